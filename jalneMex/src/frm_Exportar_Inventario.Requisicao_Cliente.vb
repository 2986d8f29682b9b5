' Exports client requisitions for a date range to a pipe-delimited text file. It builds one filter
' from the date fields and the optional company and branch boxes, clears the current user's rows
' in TMP_REQUISICAO, then copies that user's material items and service items into it. It then
' reads SRE_TMP_REQUISICAO, filtered by the same user code and grouped by entity, and writes a
' layout header, a type 1 line per entity, a type 2 line per requisition, a type 3 subtotal and a
' final type 9 grand total. Progress, a message box and tree view entries report the result.
Imports System.IO

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    Public Sub Requisicao_Cliente()

        ' Declared outside the Try so the Catch block can close whatever file was opened before
        ' the failure.
        Dim tFs_Arquivo As StreamWriter

        Try

            Loading_Inicia()

            ' Static keeps the variable between calls, but it is reassigned on every run, so the
            ' elapsed time covers only the current export.
            Static dDt_Incio_Funcao As DateTime
            dDt_Incio_Funcao = Now
            Static dDt_Fim_Funcao As New DateTime
            Dim dTs_Tempo_Execucao As New TimeSpan

            Me.Progress_Bar.Minimum = 0
            Me.Progress_Bar.Value = 0

            Dim Rst_Tabela_Temp As ADODB.Recordset
            Dim Rst_Clientes_Itens As ADODB.Recordset

            Dim sSQL_Clientes As String = String.Empty
            Dim sSQL_Tab_Temp As String = String.Empty
            Dim sSQL_Temp As String = String.Empty
            Dim sFiliais As String = String.Empty
            Dim sServicos As String = String.Empty
            Dim sTempo_Data As String
            Dim iTot_Qtd_Cli As Decimal = 0
            Dim iTot_Quant_Cli As Decimal = 0
            Dim iTot_Val_Cli As Decimal = 0
            Dim iTot_Val_Cli_Geral As Decimal = 0

            ' The two filters start identical: CDate parses the text boxes and Format rewrites
            ' them as yyyy-MM-dd for SQL Server CONVERT style 102. Text that is not a date makes
            ' CDate throw, which goes to the Catch.
            sFiliais = " (CD_REQUISICAO > 0) AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                        " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) "
            sServicos = " (CD_REQUISICAO > 0) AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                        " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) "

            ' Company and branch are only added when filled in. CLng throws on non-numeric text,
            ' so a bad code ends in the Catch before any table is touched.
            If Trim(txt_Empresa.Text).Length > 0 Then
                sFiliais += " AND (CD_EMPRESA =  " & CLng(txt_Empresa.Text) & ")"
                sServicos += " AND (CD_EMPRESA =  " & CLng(txt_Empresa.Text) & ")"
            End If
            If Trim(txt_Filial.Text).Length > 0 Then
                sFiliais += " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")"
                sServicos += " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")"
            End If

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' Only rows with this user's code are removed, so rows under other user codes stay and
            ' a rerun does not duplicate this user's data.
            CnBanco.Execute("DELETE FROM DBO.TMP_REQUISICAO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            ' Material items bring their lot and discount columns along.
            CnBanco.Execute("INSERT INTO dbo.TMP_REQUISICAO(CD_USUARIO, " &
                    "        CD_REQUISICAO, CD_VENDEDOR, CD_ENTIDADE, CD_FILIAL, CD_EMPRESA, DT_EMISSAO, DT_ENTREGA, DS_REQUISITANTE, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, " &
                    "NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_LOTE, PR_DESCONTO, VL_DESCONTO) " &
                    "SELECT" & vbTab & vbTab & vbTab & vbTab & vbTab & "    " & Codigo_Usuario & ", CD_REQUISICAO, CD_VENDEDOR, CD_ENTIDADE, CD_FILIAL, CD_EMPRESA, DT_EMISSAO, DT_ENTREGA, DS_REQUISITANTE, " &
                    "CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_LOTE, PR_DESCONTO, VL_DESCONTO " &
                    "FROM DBO.SRE_REL_REQUISICAO_ITENS WHERE (" & sFiliais & ")")

            ' Service rows are stored in the material code and description columns. The lot and
            ' discount columns are not listed, so they get whatever the table supplies by default.
            CnBanco.Execute("INSERT INTO dbo.TMP_REQUISICAO(CD_USUARIO, " &
                   "        CD_REQUISICAO, CD_VENDEDOR, CD_ENTIDADE, CD_FILIAL, CD_EMPRESA, DT_EMISSAO, DT_ENTREGA, DS_REQUISITANTE, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, " &
                   "NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) " &
                   "SELECT" & vbTab & vbTab & vbTab & vbTab & vbTab & "    " & Codigo_Usuario & ", CD_REQUISICAO, CD_VENDEDOR, CD_ENTIDADE, CD_FILIAL, CD_EMPRESA, DT_EMISSAO, DT_ENTREGA, " &
                   "DS_REQUISITANTE, CD_SERVICO,  DS_SERVICO,  DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL " &
                   "FROM DBO.SRE_REL_REQUISICAO_SERVICOS WHERE (" & sServicos & ")")

            ' Slashes from the server date/time are replaced because they are not valid in a file
            ' name.
            sTempo_Data = Busca_DataHora_Servidor(1)
            sTempo_Data = Replace(sTempo_Data, "/", "_")
            ' The name joins the default path, a fixed prefix, the Dt_Inicial and Dt_Final values
            ' and the server timestamp, all separated by runs of underscores and dashes.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Requisicao_Cliente" & "__" & Dt_Inicial & "--" & Dt_Final & "___" & sTempo_Data & ".txt"

            If File.Exists(Ds_Nome_Arquivo) = True Then

                File.Delete(Ds_Nome_Arquivo)

            End If 'If File.Exists(Ds_Nome_Arquivo) = True Then

            ' Every write below goes to this writer. Its contents are only complete once Close
            ' runs.
            tFs_Arquivo = File.CreateText(Ds_Nome_Arquivo) 'PEGA O CAMINHO MONTADO DO ARQUIVO DE EXPORTAÇÃO

            ' Client-side cursors make RecordCount available, which both the empty check and the
            ' progress bar maximum rely on.
            Rst_Tabela_Temp = New ADODB.Recordset
            With Rst_Tabela_Temp
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Rst_Clientes_Itens = New ADODB.Recordset
            With Rst_Clientes_Itens
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With


            With Rst_Tabela_Temp
                sSQL_Tab_Temp = "SELECT CD_ENTIDADE, MAX(DS_ENTIDADE) DESC_ENTIDADE FROM SRE_TMP_REQUISICAO " &
                        "WHERE CD_USUARIO = " & Codigo_Usuario & " GROUP BY CD_ENTIDADE ORDER BY CD_ENTIDADE "

                ' The arguments 2 and 1 are the ADO cursor type adOpenDynamic and lock type
                ' adLockReadOnly.
                .Open(sSQL_Tab_Temp, , 2, 1)

                If .RecordCount > 0 Then

                    Me.Progress_Bar.Maximum = .RecordCount
                    ' The |0| lines describe the field layout of record types 1, 2, 3 and 9 that
                    ' follow in the file.
                    sSQL_Temp = "|0|1|CODIGO_ENTIDADE|DESCRICAO_ENTIDADE|"
                    sSQL_Temp = sSQL_Temp & vbCrLf & "|0|2|CODIGO_FILIAL|COD_REQUISICAO|DATA_EMISSAO|DATA_ENTREGA|CD_STATUS|DS_STATUS|QUANTIDADE|VALOR_TOTAL|"
                    sSQL_Temp = sSQL_Temp & vbCrLf & "|0|3|TOTAL_QUANTIDADE_CLIENTE|TOTAL_VALOR_CLIENTE|"
                    sSQL_Temp = sSQL_Temp & vbCrLf & "|0|9|TOTAL_QUANTIDADE_GERAL|TOTAL_VALOR_GERAL|"
                    tFs_Arquivo.WriteLine(sSQL_Temp)

                Else

                    ' When no entity is found, the file is closed and left on disk empty, and the
                    ' method returns before any totals are written.
                    .Close()
                    tFs_Arquivo.Close()

                    Loading_Fim()
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", vbInformation, "Mivorio Empresarial")
                    Exit Sub

                End If 'If .RecordCount > 0 Then

                .MoveFirst()

                Do While .EOF = False

                    ' The entity line has no trailing pipe, unlike the other record types.
                    sSQL_Temp = "|1|" & .Fields("CD_ENTIDADE").Value & "|" & .Fields("DESC_ENTIDADE").Value
                    tFs_Arquivo.WriteLine(sSQL_Temp)

                    With Rst_Clientes_Itens
                        ' The per-entity totals are reset here, while the overall totals keep
                        ' accumulating across entities.
                        iTot_Val_Cli = 0
                        iTot_Qtd_Cli = 0

                        ' Grouping by branch, entity and requisition collapses item rows into one
                        ' line per requisition. MAX picks the single header value and SUM adds up
                        ' quantity and value.
                        sSQL_Tab_Temp = " SELECT CD_FILIAL, CD_REQUISICAO, MAX(DT_EMISSAO) DATA_EMISSAO, MAX(DT_ENTREGA) DATA_ENTREGA, " &
                                "  MAX(CD_STATUS) COD_STATUS, MAX(DS_STATUS) DESC_STATUS , SUM(NR_QUANTIDADE) QUANTIDADE, " &
                                " SUM(VL_TOTAL) VALOR_TOTAL " &
                                " FROM SRE_TMP_REQUISICAO WHERE CD_ENTIDADE = " & Rst_Tabela_Temp.Fields("CD_ENTIDADE").Value & " AND CD_USUARIO = " & Codigo_Usuario &
                                " GROUP BY CD_FILIAL, CD_ENTIDADE, CD_REQUISICAO"
                        .Open(sSQL_Tab_Temp, , 2, 1)
                        .MoveFirst()

                        Do While .EOF = False

                            sSQL_Temp = "|2|"
                            sSQL_Temp = sSQL_Temp & .Fields("CD_FILIAL").Value
                            sSQL_Temp = sSQL_Temp & "|"
                            sSQL_Temp = sSQL_Temp & .Fields("CD_REQUISICAO").Value
                            sSQL_Temp = sSQL_Temp & "|"
                            sSQL_Temp = sSQL_Temp & .Fields("DATA_EMISSAO").Value
                            sSQL_Temp = sSQL_Temp & "|"
                            sSQL_Temp = sSQL_Temp & .Fields("DATA_ENTREGA").Value
                            sSQL_Temp = sSQL_Temp & "|"
                            ' Status code and description share one field, joined by a dash.
                            sSQL_Temp = sSQL_Temp & .Fields("COD_STATUS").Value & "-" & .Fields("DESC_STATUS").Value
                            sSQL_Temp = sSQL_Temp & "|"
                            sSQL_Temp = sSQL_Temp & .Fields("QUANTIDADE").Value
                            sSQL_Temp = sSQL_Temp & "|"
                            sSQL_Temp = sSQL_Temp & .Fields("VALOR_TOTAL").Value
                            sSQL_Temp = sSQL_Temp & "|"

                            tFs_Arquivo.WriteLine(sSQL_Temp)

                            ' The raw field values are added to Decimal totals. A null value
                            ' cannot be converted and sends execution to the Catch.
                            iTot_Val_Cli += .Fields("VALOR_TOTAL").Value
                            iTot_Qtd_Cli += .Fields("QUANTIDADE").Value

                            .MoveNext()

                        Loop 'Do While .EOF = False

                        ' For example, two requisitions with quantities 3 and 5 and values 10 and
                        ' 5 give the line |3|8|15|.
                        sSQL_Temp = "|3|" & iTot_Qtd_Cli & "|" & iTot_Val_Cli & "|"
                        tFs_Arquivo.WriteLine(sSQL_Temp)

                        iTot_Val_Cli_Geral = iTot_Val_Cli_Geral + iTot_Val_Cli
                        iTot_Quant_Cli = iTot_Quant_Cli + iTot_Qtd_Cli

                    End With 'With Rst_Clientes_Itens

                    Progress_Bar.Value += 1

                    ' The item recordset must be closed before the next entity reopens it with a
                    ' new query.
                    Rst_Clientes_Itens.Close()

                    .MoveNext()

                Loop 'Do While .EOF = False

            End With 'With Rst_Tabela_Temp

            Rst_Tabela_Temp.Close()
            ' The grand total line is written after every entity, summing all the subtotal lines.
            sSQL_Temp = "|9|" & iTot_Quant_Cli & "|" & iTot_Val_Cli_Geral & "|"
            tFs_Arquivo.WriteLine(sSQL_Temp)

            dDt_Fim_Funcao = Now
            ' TotalSeconds of this span is shown below with six decimal places.
            dTs_Tempo_Execucao = dDt_Fim_Funcao.Subtract(dDt_Incio_Funcao)  ' Este método subtrai o valor de dDt_Incio_Funcao de dDt_Fim_Funcao 

            Loading_Fim()

            MsgBox("Processo Concluído Com Sucesso.", vbInformation, "Mivorio Empresarial")

            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo & "")
            TreeView.Nodes.Add("Tempo decorrido: " & dTs_Tempo_Execucao.TotalSeconds().ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' The file is closed only after the success message and tree view entries.
            tFs_Arquivo.Close()

        Catch ex As Exception

            ' On failure, the partially written file is closed and kept on disk.
            If tFs_Arquivo IsNot Nothing Then tFs_Arquivo.Close()

            Loading_Fim()
            ' The error text includes the current method name so the handler can tell which export
            ' failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

    End Sub


End Class
