' Builds the SPED Fiscal C197 lines and supporting SQL for the export form, and drives the
' inventory-date controls. For C197, the caller gets the launch codes, then the distinct fiscal
' operations per launch. ObterRegistro197 then reopens a shared recordset for each
' launch/operation pair. It writes one pipe-delimited line per item that
' ValidarMaterialVinculadoMensagemNatureza accepts and increments the caller's line counters by
' reference. The inventory combo's events show or hide the third-party stock panel and fill in a
' suggested inventory date derived from the period's final date. The remaining helpers map
' indicator codes, resolve accounting and entity data through the injected repositories, and build
' the 0200 item query for production orders.
Imports System.Text
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports nMivorio.NFe.Tipos
Imports Mivorio.Empresarial.BD.Tabelas
Imports Mivorio.Empresarial.BD.Tipos
Imports nMivorio.Tools
Imports Mivorio.Empresarial.Entities.Entidades
Imports Mivorio.Empresarial.Repositorio.Cadastros
Imports Mivorio.Empresarial.Repositorio.Contabilidade
Imports Mivorio.Empresarial.Repositorio.FilialRepositorio
Imports Mivorio.Empresarial.Repositorio.Materiais
Imports Mivorio.Empresarial.Repositorio.Faturamentos
Imports Mivorio.Empresarial.Repositorio.Faturamentos.NotaCompra
Imports Mivorio.Empresarial.Repositorio.Faturamentos.NotaVenda
Imports Mivorio.Empresarial.Entities

Partial Public Class frm_Exportar_SPED_Fiscal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Collects the distinct CD_LANCAMENTO values of the whole recordset into one comma-separated
    ''' string, the shape an SQL IN list needs. Duplicates collapse in the HashSet, so rows 10, 12,
    ''' 10 give two codes. An empty recordset yields an empty string. The recordset is left
    ''' positioned at EOF.
    ''' </summary>
    Private Function ObterCodigosLancamentoIN(recordset As ADODB.Recordset) As String
        Dim lista As HashSet(Of String) = New HashSet(Of String)

        ' MoveFirst is only called when the recordset has rows, because ADO raises an error on
        ' MoveFirst when BOF and EOF are both true.
        If Not (recordset.BOF AndAlso recordset.EOF) Then recordset.MoveFirst()

        While Not recordset.EOF
            lista.Add(recordset.Fields("CD_LANCAMENTO").Value.ToString())
            recordset.MoveNext()
        End While

        Return String.Join(",",
                           lista)
    End Function

    ''' <summary>
    ''' Returns the query listing the C195 message codes for one launch; the Long code goes into the
    ''' SQL unquoted.
    ''' </summary>
    Private Function RetornarSqlCodigosMensagemSpedC195(cod_Lancamento_C100 As Long) As String
        Dim strSql As StringBuilder = New StringBuilder()

        strSql.AppendLine("SELECT CD_MENSAGEM")
        strSql.AppendLine("FROM SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C195")
        strSql.AppendLine(String.Format("WHERE CD_LANCAMENTO = {0}",
                         cod_Lancamento_C100))

        Return strSql.ToString()
    End Function

    ''' <summary>
    ''' GROUP BY makes each fiscal operation of the launch appear once, so one pass per operation
    ''' covers all its C197 rows.
    ''' </summary>
    Private Function RetornarSqlOperacaoesFiscaisSpedC197(cod_Lancamento_C100 As Long) As String
        Dim strSql As StringBuilder = New StringBuilder()

        strSql.AppendLine("SELECT CD_OPERACAO_FISCAL")
        strSql.AppendLine("FROM SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C197")
        strSql.AppendLine(String.Format("WHERE CD_LANCAMENTO = {0}",
                         cod_Lancamento_C100))
        strSql.AppendLine("GROUP BY CD_OPERACAO_FISCAL")

        Return strSql.ToString()
    End Function

    ''' <summary>
    ''' Reopens the given recordset with the C197 rows of one launch and fiscal operation and writes
    ''' one line per accepted row. The fields are, in order: adjustment code, complementary
    ''' description, product code, base, rate, value and an empty last field. Both counters are
    ''' ByRef, so the caller's totals rise by one for every line written.
    ''' </summary>
    Private Sub ObterRegistro197(ByRef tbExportar_C197_NF_Faturamento As ADODB.Recordset,
                                     codigoMensagem As String,
                                     ByRef arqExportacao As System.IO.StreamWriter,
                                     codigoLancamentoC100 As String,
                                     ByRef TotalLinhasRegistroC As Long,
                                     ByRef TotalLinhasRegistroC197 As Long,
                                     codigoOperacaoFiscal As Integer)
        Try

            Dim rs = tbExportar_C197_NF_Faturamento
            Dim strSql As String

            ' State 1 is the open state; the recordset is closed first so that it can be reopened
            ' with the new query.
            If tbExportar_C197_NF_Faturamento.State = 1 Then rs.Close()

            ' CLng throws on a non-numeric launch code; that exception lands in the Catch below,
            ' and nothing is written.
            strSql = String.Format("SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C197 WHERE CD_LANCAMENTO = {0} AND CD_OPERACAO_FISCAL = {1}",
                                   CLng(codigoLancamentoC100),
                                   codigoOperacaoFiscal)
            Abrir_RecordSet(tbExportar_C197_NF_Faturamento,
                            strSql)

            If tbExportar_C197_NF_Faturamento.RecordCount > 0 Then
                ProgressBar.Visible = True

                While Not rs.EOF
                    ' AndAlso keeps the service lookups from running for rows whose CD_MATERIAL is
                    ' not numeric; such rows are skipped entirely rather than written with an
                    ' empty product code.
                    If IsNumeric(tbExportar_C197_NF_Faturamento.Fields("CD_MATERIAL").Value) AndAlso
                       ValidarMaterialVinculadoMensagemNatureza(codigoMensagem,
                                                                codigoLancamentoC100,
                                                                tbExportar_C197_NF_Faturamento.Fields("CD_MATERIAL").Value,
                                                                CInt(tbExportar_C197_NF_Faturamento.Fields("CD_ITEM").Value)) Then

                        arqExportacao.Write(String.Format("|C197|{0}|",
                                                          tbExportar_C197_NF_Faturamento.Fields("DS_CODIGO_AJUSTE_OPERACAO").Value))

                        ' A NULL description becomes an empty field, so the line keeps the same
                        ' number of pipe-separated fields.
                        arqExportacao.Write(String.Format("{0}|",
                                                          If(Not IsDBNull(tbExportar_C197_NF_Faturamento.Fields("DS_DESCRICAO_COMPLEMENTAR").Value),
                                                              tbExportar_C197_NF_Faturamento.Fields("DS_DESCRICAO_COMPLEMENTAR").Value, "")))

                        If IsNumeric(tbExportar_C197_NF_Faturamento.Fields("CD_MATERIAL").Value) Then
                            ' When Nr_Codigo_Produto_NFe is 1 the product is identified by
                            ' CD_IDENTIFICACAO; any other setting uses the internal CD_MATERIAL,
                            ' which should match the code used elsewhere in the file.
                            Select Case Nr_Codigo_Produto_NFe
                                Case 1
                                    arqExportacao.Write(tbExportar_C197_NF_Faturamento.Fields("CD_IDENTIFICACAO").Value)
                                Case Else
                                    arqExportacao.Write(tbExportar_C197_NF_Faturamento.Fields("CD_MATERIAL").Value)
                            End Select
                        Else
                            arqExportacao.Write("")
                        End If

                        arqExportacao.Write("|")

                        ' The "Standard" format gives thousands separators and two decimals, and
                        ' the Replace strips the dots. Under a culture with "." for thousands and
                        ' "," for decimals, 1234.5 becomes "1.234,50" and then "1234,50".
                        arqExportacao.Write(Replace(Format(tbExportar_C197_NF_Faturamento.Fields("VL_BASE_COMPLEMENTAR").Value,
                                                           "Standard"),
                                                    ".",
                                                    ""))

                        arqExportacao.Write("|")

                        arqExportacao.Write(Replace(Format(tbExportar_C197_NF_Faturamento.Fields("AL_COMPLEMENTAR").Value,
                                                           "Standard"),
                                                    ".",
                                                    ""))

                        arqExportacao.Write("|")

                        arqExportacao.Write(Replace(Format(tbExportar_C197_NF_Faturamento.Fields("VL_COMPLEMENTAR").Value,
                                                           "Standard"),
                                                    ".",
                                                    ""))
                        ' The last field of the line is written empty, followed by the closing
                        ' pipe.
                        arqExportacao.Write("|")
                        arqExportacao.Write("")
                        arqExportacao.Write("|")
                        arqExportacao.WriteLine()

                        TotalLinhasRegistroC += 1
                        TotalLinhasRegistroC197 += 1
                    End If
                    tbExportar_C197_NF_Faturamento.MoveNext()
                End While
            End If

            rs = Nothing
        Catch ex As Exception
            ' An exception stops the loop at the current row. Lines already written stay in the
            ' stream and are already counted, and the error is reported with the method name.
            Trata_Erros(ex.Message &
                        vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString(),
                            Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a C197 row only if the outgoing note item for that launch, material and item number
    ''' exists. The item's CME code together with the message code must also return at least one
    ''' default-message record. The CInt conversions throw on non-numeric input.
    ''' </summary>
    Private Function ValidarMaterialVinculadoMensagemNatureza(codigoMensagem As String,
                                                              codigoLancamentoC100 As String,
                                                              codigoMaterial As Object,
                                                              item As Integer) As Boolean
        Dim nota As NotaFiscalItens = _faturamentoServicoBusca.ObterItemNotaSaidaSped197(CInt(codigoLancamentoC100), CInt(codigoMaterial), item)

        If nota IsNot Nothing Then

            Dim msg = _contabilidateServicoBusca.BuscarDadosMensagemPadrao(nota.CodigoCme, CInt(codigoMensagem))

            If msg.FirstOrDefault() IsNot Nothing Then
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Collapses the indicator to the three exported values: 0 and 1 become 1, 2 stays 2, and
    ''' anything else, such as 5 or -1, becomes 9.
    ''' </summary>
    Private Function ObterNumeroIndicadorInscricaoEstadual(numeroIndicadorInscricaoEstadual As Integer) As Object
        Select Case numeroIndicadorInscricaoEstadual
            Case 0,
                 1
                Return 1

            Case 2
                Return 2

            Case Else
                Return 9
        End Select
    End Function

    ''' <summary>
    ''' Takes the material of the first item of the incoming note and returns that material's
    ''' expense accounting account. Only a positive account number is returned; otherwise an empty
    ''' string is returned, so callers receive either an Integer or a String.
    ''' </summary>
    Private Function ObterContaContabilItemNotaEntrada(codigoNotaEntrada As Integer) As Object
        Dim codigoMaterial As Long = _notaEntradaRepositorio.
                                     ObterItensNotaFiscalEntrada(codigoNotaEntrada).
                                     ToList().
                                     FirstOrDefault().
                                     CodigoMaterial
        Dim codigoContaContabil As Integer? = _materialRepositorio.BuscarMaterial(codigoMaterial).CodigoContaContabilDespesa
        If codigoContaContabil.HasValue AndAlso codigoContaContabil > 0 Then
            Return codigoContaContabil
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Resolves the branch by branch and company codes, then loads the entity linked to that
    ''' branch.
    ''' </summary>
    Private Function ObterEntidadeFilial(codigoFilial As Integer, codigoEmpresa As Integer) As Entidade
        Dim codigoEntidade As Integer = _filialRepositorio.ObterFilial(codigoFilial, codigoEmpresa).
                                        CodigoEntidade

        Return _entidadeRepositorio.ObterEntidade(codigoEntidade)
    End Function

    ''' <summary>
    ''' Acts only when the inventory combo is on index 1. The final date comes from txt_DtFinal, or
    ''' from Dt_Final when X_PDV is set. The suggested inventory date is the last day of the month
    ''' two months earlier, in dd/MM/yyyy text. January and February roll back into the previous
    ''' year: a final date in January of year Y gives 30/11/(Y-1).
    ''' </summary>
    Private Sub Sugestao_DataInventario()
        If cmb_Gerar_Registro_Inventario.SelectedIndex = 1 Then
            If Not X_PDV Then
                Dt_Inventario_Sugestao = txt_DtFinal.Text
            Else
                Dt_Inventario_Sugestao = Dt_Final
            End If

            ' CDate parses the text with the current culture, so the final date must be in a form
            ' that culture accepts.
            Select Case Month(CDate(Dt_Inventario_Sugestao))
                Case 1
                    txt_DtInventario.Text = "30/11/" & (Year(CDate(Dt_Inventario_Sugestao)) - 1)
                    Exit Sub
                Case 2
                    txt_DtInventario.Text = "31/12/" & (Year(CDate(Dt_Inventario_Sugestao)) - 1)
                    Exit Sub
                Case 3
                    txt_DtInventario.Text = "31/01/" & Year(CDate(Dt_Inventario_Sugestao))
                    Exit Sub
                Case 4
                    ' For April the suggestion is the end of February; DaysInMonth supplies 29 in
                    ' leap years and 28 otherwise.
                    txt_DtInventario.Text = DateTime.DaysInMonth(Year(CDate(Dt_Inventario_Sugestao)), 2) & "/02/" & Year(CDate(Dt_Inventario_Sugestao))
                    Exit Sub
                Case 5
                    txt_DtInventario.Text = "31/03/" & Year(CDate(Dt_Inventario_Sugestao))
                    Exit Sub
                Case 6
                    txt_DtInventario.Text = "30/04/" & Year(CDate(Dt_Inventario_Sugestao))
                    Exit Sub
                Case 7
                    txt_DtInventario.Text = "31/05/" & Year(CDate(Dt_Inventario_Sugestao))
                    Exit Sub
                Case 8
                    txt_DtInventario.Text = "30/06/" & Year(CDate(Dt_Inventario_Sugestao))
                    Exit Sub
                Case 9
                    txt_DtInventario.Text = "31/07/" & Year(CDate(Dt_Inventario_Sugestao))
                    Exit Sub
                Case 10
                    txt_DtInventario.Text = "31/08/" & Year(CDate(Dt_Inventario_Sugestao))
                    Exit Sub
                Case 11
                    txt_DtInventario.Text = "30/09/" & Year(CDate(Dt_Inventario_Sugestao))
                    Exit Sub
                Case 12
                    txt_DtInventario.Text = "31/10/" & Year(CDate(Dt_Inventario_Sugestao))
            End Select
        End If
    End Sub

    Private Sub txt_DtInventario_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInventario.GotFocus
        Call ComFocus(txt_DtInventario, "Data para o Inventário.", 0)
    End Sub

    Private Sub txt_DtInventario_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInventario.LostFocus
        Call SemFocus(txt_DtInventario, 1)
    End Sub

    Private Sub txt_DtInventario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInventario.KeyPress
        ' Each keystroke is replaced by the character Numeros returns for its code, so Numeros
        ' decides what can be typed into the date box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Skips validation when txt_Empresa holds txt_DescCampo. Non-blank text must pass Format_Data,
    ''' or e.Cancel keeps focus in the box. Blank text calls Provider_Erro with an empty message for
    ''' this box.
    ''' </summary>
    Private Sub txt_DtInventario_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInventario.Validating
        Try
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_DtInventario.Text) <> "" Then
                If Not Format_Data(txt_DtInventario, txt_DtInventario.Text) Then e.Cancel = True : Exit Sub
            Else
                Call Provider_Erro(ErrorProvider, txt_DtInventario, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message &
                        vbNewLine &
                        "Natureza Do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString(),
                            Name)
        End Try
    End Sub

    ''' <summary>
    ''' Click and SelectedIndexChanged run the same pair: the panel visibility is updated before the
    ''' date suggestion is filled in.
    ''' </summary>
    Private Sub cmb_Gerar_Registro_Inventario_Click(sender As Object, e As EventArgs) Handles cmb_Gerar_Registro_Inventario.Click
        Call Exibir_Inventario_Estoque_Terceiros()
        Call Sugestao_DataInventario()
    End Sub

    Private Sub cmb_Gerar_Registro_Inventario_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Gerar_Registro_Inventario.SelectedIndexChanged
        Call Exibir_Inventario_Estoque_Terceiros()
        Call Sugestao_DataInventario()
    End Sub

    ''' <summary>
    ''' The third-party stock panel is shown only for index 1. When it is hidden, its combo is reset
    ''' to index 0, so an option chosen earlier does not carry into an export where the panel is not
    ''' visible.
    ''' </summary>
    Private Sub Exibir_Inventario_Estoque_Terceiros()
        Try
            If cmb_Gerar_Registro_Inventario.SelectedIndex = 1 Then
                pnl_Gerar_Inventario_Estoque_Terceiros.Visible = True
            Else
                pnl_Gerar_Inventario_Estoque_Terceiros.Visible = False
                cmb_Gerar_Inventario_Estoque_Terceiros.SelectedIndex = 0
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message &
                        vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString(),
                            Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the classification description of the material by joining TBL_MATERIAIS to its
    ''' classification table; the Integer code is interpolated directly into the SQL.
    ''' </summary>
    Private Function ObterClassificacaoitem(cdMaterial As Integer) As String

        Dim strSql As StringBuilder = New StringBuilder()

        strSql.Append("SELECT TBL_MATERIAIS_CLASSIFICACAO_ITEM.DS_CLASSIFICACAO_ITEM FROM TBL_MATERIAIS INNER JOIN TBL_MATERIAIS_CLASSIFICACAO_ITEM ")
        strSql.Append(($"ON TBL_MATERIAIS.CD_CLASSIFICACAO_ITEM = TBL_MATERIAIS_CLASSIFICACAO_ITEM.CD_CLASSIFICACAO WHERE TBL_MATERIAIS.CD_MATERIAL = {cdMaterial}"))

        Dim dsclassificacao As String = retornarValorConsulta(Of String)(strSql.ToString(), "", False)

        Return dsclassificacao

    End Function


    Private Function VerificarICMSDesoneradoHabilitado(codigoMaterial As String) As Boolean
        Dim habilitado As Boolean
        Return habilitado
    End Function

    ''' <summary>
    ''' Builds the 0200 item query for materials that appear in production orders, both as consumed
    ''' and as produced. Null text columns are replaced with empty strings. The caller's filter is
    ''' applied to the combined set, and GROUP BY returns each distinct material row once. The SQL
    ''' text is returned typed as Object.
    ''' </summary>
    Friend Shared Function ObterSQLRegistros0200OrdemProducao(filtro As String) As Object

        Dim strSql As StringBuilder = New StringBuilder

        strSql.AppendLine("SELECT CD_MATERIAL,")
        strSql.AppendLine(vbTab & "DS_MATERIAL,")
        strSql.AppendLine(vbTab & "CD_IDENTIFICACAO,")
        strSql.AppendLine(vbTab & "CD_CODBARRA,")
        strSql.AppendLine(vbTab & "CD_IMPORTACAO,")
        strSql.AppendLine(vbTab & "DS_UNIDADE_ABREVIATURA,")
        strSql.AppendLine(vbTab & "CD_TIPO_ITEM,")
        strSql.AppendLine(vbTab & "CD_NCM,")
        strSql.AppendLine(vbTab & "CD_EX,")
        strSql.AppendLine(vbTab & "CD_GENERO,")
        strSql.AppendLine(vbTab & "AL_ICMS_DENTRO_UF,")
        strSql.AppendLine(vbTab & "CD_CEST,")
        strSql.AppendLine(vbTab & "DS_MATERIAL_NF")
        ' The two selects are wrapped in a derived table named TBL so the filter can use
        ' DT_EMISSAO, CD_FILIAL and CD_EMPRESA, which are not in the final column list.
        strSql.AppendLine(" FROM(")
        strSql.AppendLine("SELECT TBL_MATERIAIS.CD_MATERIAL, TBL_MATERIAIS.DS_MATERIAL, CD_IDENTIFICACAO, ISNULL(CD_CODBARRA,'') AS CD_CODBARRA, ISNULL(CD_IMPORTACAO,'') AS CD_IMPORTACAO, ISNULL(dbo.TBL_MATERIAIS_UNIDADE.DS_ABREVIATURA, '') AS DS_UNIDADE_ABREVIATURA, ISNULL(CD_TIPO_ITEM,'') AS CD_TIPO_ITEM, ISNULL(CD_NCM,'') AS CD_NCM, ISNULL(CD_EX,'') AS CD_EX, ISNULL(CD_GENERO,'') AS CD_GENERO, AL_ICMS_DENTRO_UF, CD_CEST, DS_MATERIAL_NF, DT_ENTRADA AS DT_EMISSAO, TBL_ORDEM_PRODUCAO.CD_FILIAL, TBL_ORDEM_PRODUCAO.CD_EMPRESA")
        strSql.AppendLine("FROM TBL_ORDEM_PRODUCAO")
        ' The LEFT JOIN is followed by an INNER JOIN on the consumption row's material, so orders
        ' without consumption rows contribute nothing from this branch.
        strSql.AppendLine("LEFT JOIN TBL_ORDEM_PRODUCAO_CONSUMO")
        strSql.AppendLine(vbTab & "ON TBL_ORDEM_PRODUCAO_CONSUMO.CD_ENTRADA = TBL_ORDEM_PRODUCAO.CD_ENTRADA")
        strSql.AppendLine("INNER JOIN TBL_MATERIAIS")
        strSql.AppendLine(vbTab & "ON TBL_MATERIAIS.CD_MATERIAL = TBL_ORDEM_PRODUCAO_CONSUMO.CD_MATERIAL")
        strSql.AppendLine("INNER JOIN dbo.TBL_MATERIAIS_UNIDADE")
        strSql.AppendLine(vbTab & "ON dbo.TBL_MATERIAIS.CD_UNIDADE = dbo.TBL_MATERIAIS_UNIDADE.CD_UNIDADE")
        strSql.AppendLine("")
        ' UNION ALL keeps rows duplicated between consumed and produced materials; the GROUP BY at
        ' the end removes them.
        strSql.AppendLine("UNION ALL ")
        strSql.AppendLine("")
        strSql.AppendLine("SELECT TBL_MATERIAIS.CD_MATERIAL, TBL_MATERIAIS.DS_MATERIAL, CD_IDENTIFICACAO, ISNULL(CD_CODBARRA,'') AS CD_CODBARRA, ISNULL(CD_IMPORTACAO,'') AS CD_IMPORTACAO, ISNULL(dbo.TBL_MATERIAIS_UNIDADE.DS_ABREVIATURA, '') AS DS_UNIDADE_ABREVIATURA, ISNULL(CD_TIPO_ITEM,'') AS CD_TIPO_ITEM, ISNULL(CD_NCM,'') AS CD_NCM, ISNULL(CD_EX,'') AS CD_EX, ISNULL(CD_GENERO,'') AS CD_GENERO, AL_ICMS_DENTRO_UF, CD_CEST, DS_MATERIAL_NF, DT_ENTRADA AS DT_EMISSAO, TBL_ORDEM_PRODUCAO.CD_FILIAL, TBL_ORDEM_PRODUCAO.CD_EMPRESA")
        strSql.AppendLine("FROM TBL_ORDEM_PRODUCAO")
        strSql.AppendLine("LEFT JOIN TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO")
        strSql.AppendLine(vbTab & "ON TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO.CD_ENTRADA = TBL_ORDEM_PRODUCAO.CD_ENTRADA")
        strSql.AppendLine("INNER JOIN TBL_MATERIAIS")
        strSql.AppendLine(vbTab & "ON TBL_MATERIAIS.CD_MATERIAL = TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO.CD_MATERIAL")
        strSql.AppendLine("INNER JOIN dbo.TBL_MATERIAIS_UNIDADE")
        strSql.AppendLine(vbTab & "ON dbo.TBL_MATERIAIS.CD_UNIDADE = dbo.TBL_MATERIAIS_UNIDADE.CD_UNIDADE")
        strSql.AppendLine(") TBL")
        ' The filter is raw SQL text wrapped in parentheses, so any OR inside it stays grouped as
        ' a single condition.
        strSql.AppendLine(String.Format("WHERE ({0})",
                                        filtro))
        strSql.AppendLine("GROUP BY CD_MATERIAL, DS_MATERIAL, CD_IDENTIFICACAO, CD_CODBARRA, CD_IMPORTACAO, DS_UNIDADE_ABREVIATURA, CD_TIPO_ITEM, CD_NCM, CD_EX, CD_GENERO, AL_ICMS_DENTRO_UF, CD_CEST, DS_MATERIAL_NF")

        Return strSql.ToString

    End Function


End Class
