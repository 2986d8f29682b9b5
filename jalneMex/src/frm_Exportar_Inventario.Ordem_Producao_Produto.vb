' Exports production orders for a date range to a pipe-delimited text file, showing each produced
' material followed by the materials consumed to make it. The method first clears the current
' user's rows from a temporary table and refills it from two report views: one with produced items
' and one with consumed items. It then groups those rows by produced material and writes several
' kinds of line to the file: header lines, per-material detail lines, per-material subtotals and
' grand totals. A splash screen, the status bar and a progress bar show progress, and the log
' TreeView gets a summary with the file name and elapsed time.
Imports System.IO

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the period from txt_DtInicial and txt_DtFinal, and optionally the company and branch
    ''' from txt_Empresa and txt_Filial. Ds_Nome_Arquivo ends up holding the path of the file it
    ''' creates.
    ''' </summary>
    Public Sub Ordem_Producao_Produto()

        ' Declared outside the Try so the Catch block can close the file if an error happens after
        ' it was created.
        Dim txw_arquivo_texto As StreamWriter

        Try

            ' Inicia Splash screen 
            Procedures.Loading_Inicia()

            ' Static locals keep their value between calls, so the start time is reassigned on
            ' every run rather than set in the declaration.
            Static Dt_Hora_Inicio_Processo As Date

            Dt_Hora_Inicio_Processo = Now()

            ' The initializer runs only on the first call; later runs overwrite this value once
            ' the file has been written.
            Static Dt_Hora_Fim_Geracao As Date = Nothing
            Dim Dt_Hora_Decorrida As TimeSpan

            ' Assigning Nothing to a TimeSpan gives zero, so the elapsed time reads 0 until it is
            ' calculated.
            Dt_Hora_Decorrida = Nothing

            ' Define Objetos para Manipualar as ProgressBar usadas para visualização dos Passos dos Processos 
            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            Dim trc_string As String = ""
            Dim arquivo As String = ""
            Dim Ds_Cabecalho As String = ""
            Dim ds_criterio As String = ""

            Dim Total_Quantidade_Movimentada_Produzida As Decimal = 0
            Dim Total_Quantidade_Movimentada_Consumida As Decimal = 0
            Dim Total_Valor_Movimentado_Produzida As Decimal = 0
            Dim Total_Valor_Movimentado_Consumida As Decimal = 0
            Dim Total_Final_Movimentada_Produzida As Decimal = 0
            Dim Total_Final_Movimentada_Consumida As Decimal = 0
            Dim Total_Valor_Final_Movimentada_Produzida As Decimal = 0
            Dim Total_Valor_Final_Movimentada_Consumida As Decimal = 0

            ' Shared WHERE clause for both view inserts: entry code above zero, entry date within
            ' the period (BETWEEN includes both ends) and status 1. CDate throws on invalid date
            ' text, and the Catch block reports the error.
            ds_criterio = " (CD_ENTRADA > 0) AND (DT_ENTRADA BETWEEN " & _
                "CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & _
                "', 102)  AND " & _
                "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & _
                "', 102)) " & _
                " AND (CD_STATUS = 1)"
            ' Each filter is added only when its box holds non-blank text; CLng throws on
            ' non-numeric input before any SQL is run.
            If Trim(txt_Empresa.Text).Length > 0 Then
                ds_criterio = ds_criterio & " AND (CD_EMPRESA =  " & CLng(Trim(txt_Empresa.Text)) & ")"
            End If

            If Trim(txt_Filial.Text).Length > 0 Then
                ds_criterio = ds_criterio & " AND (CD_FILIAL = " & CLng(Trim(txt_Filial.Text)) & ")"
            End If

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' Deletes only this user's rows, so several users can run the export at once without
            ' clearing each other's data.
            CnBanco.Execute("DELETE FROM DBO.TMP_ORDEM_PRODUCAO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Produtos Produzidos Ordem de Produção."
            Application.DoEvents()

            ' Produced rows fill the main quantity and cost columns (NR_QUANTIDADE, VL_CUSTO) and
            ' leave the consumption columns unset.
            CnBanco.Execute("INSERT INTO dbo.TMP_ORDEM_PRODUCAO(CD_USUARIO," & _
                "        CD_ENTRADA, CD_PEDIDO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, " & _
                "DT_ENTRADA, DT_ENTREGA, NR_QUANTIDADE, VL_CUSTO, " & _
                "DS_OBS, DS_OBS_ITEM, DS_COMENTARIOS) SELECT" & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "       " & Codigo_Usuario & ", CD_ENTRADA, CD_PEDIDO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, " & _
                "CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, " & _
                "DT_ENTRADA, DT_ENTREGA, NR_QUANTIDADE, VL_CUSTO, " & _
                "DS_OBS, DS_OBS_ITEM, DS_COMENTARIOS FROM DBO.SRE_REL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO WHERE (" & ds_criterio & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Produtos Consumidos Ordem de Produção."
            Application.DoEvents()

            ' Consumed rows keep the produced material code for grouping, but the view's
            ' NR_QUANTIDADE and VL_CUSTO go into the consumption columns, and X_CONSUMO is fixed
            ' at 1. This lets the grouping queries below tell the two kinds of row apart by
            ' CD_MATERIAL_CONSUMO being null or not.
            cnBanco.Execute("INSERT INTO dbo.TMP_ORDEM_PRODUCAO(CD_USUARIO," & _
                "        CD_ENTRADA, CD_PEDIDO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, " & _
                "CD_MATERIAL_CONSUMO, DS_MATERIAL_CONSUMO, DS_UNIDADE_CONSUMO, DT_ENTRADA, DT_ENTREGA, DS_OBS, DS_OBS_ITEM, DS_COMENTARIOS, " & _
                "NR_QUANTIDADE_CONSUMO, VL_CUSTO_CONSUMO, X_CONSUMO) SELECT" & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "       " & Codigo_Usuario & ", CD_ENTRADA, CD_PEDIDO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, " & _
                "CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, " & _
                "CD_MATERIAL_CONSUMO, DS_MATERIAL_CONSUMO, DS_UNIDADE_CONSUMO, " & _
                "DT_ENTRADA, DT_ENTREGA, DS_OBS, DS_OBS_ITEM, DS_COMENTARIOS, " & _
                "NR_QUANTIDADE,         VL_CUSTO,         1 FROM DBO.SRE_REL_ORDEM_PRODUCAO_CONSUMO WHERE (" & ds_criterio & ")")

            'Grava os dados no Arquivo Texto

            arquivo = Busca_DataHora_Servidor(1)
            ' Replaces slashes in the server timestamp because a slash cannot appear in a file
            ' name. This timestamp makes repeated exports for the same period produce separate
            ' files.
            arquivo = Replace(arquivo, "/", "_")

            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Ordem_Producao_Produto__" & _
                Dt_Inicial & "--" & Dt_Final & _
                "___" & arquivo & ".txt"

            ' Removes any earlier file with the same name so the export starts from an empty file.
            If File.Exists(Variaveis.Ds_Nome_Arquivo) Then
                File.Delete(Variaveis.Ds_Nome_Arquivo)
            End If

            ' Cria o Arquivo
            txw_arquivo_texto = File.CreateText(Ds_Nome_Arquivo)

            ' Tb_Principal goes through the produced materials, and Tb_Interna is reopened for
            ' each of them to list its consumed materials.
            Dim Tb_Principal As New ADODB.Recordset
            Dim Tb_Interna As New ADODB.Recordset

            With Tb_Principal
                .ActiveConnection = Variaveis.CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the
                ' empty check and the progress bar maximum depend on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With Tb_Interna
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With Tb_Principal

                ' One row per produced material code. Description and unit come from MAX because
                ' the rows of one material are expected to share them.
                trc_string = " SELECT CD_MATERIAL, MAX(DS_MATERIAL) DESC_MATERIAL, MAX(DS_UNIDADE) DESC_UNIDADE, " & _
                 "SUM(NR_QUANTIDADE) SOMA_QUANTIDADE, SUM(VL_CUSTO) SOMA_CUSTO" & _
                 " FROM SRE_TMP_ORDEM_PRODUCAO" & _
                 " WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario & _
                 " GROUP BY CD_MATERIAL" & _
                 " ORDER BY CD_MATERIAL ASC"

                .Open(trc_string, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                ' When no rows are found, everything opened so far is closed and the method leaves
                ' early. The text file already exists by this point and stays on disk empty.
                If .RecordCount > 0 Then

                    Progress_Bar.Maximum = .RecordCount

                    ' Each header line starts with 0, then the code of the record type it
                    ' describes, then that type's field names, so a reader can map the codes 1, 2,
                    ' 3, 4, 8 and 9 to their columns.
                    Ds_Cabecalho = "|0|1|CODIGO_MATERIAL|DS_MATERIAL|UNIDADE|QUANTIDADE|VALOR_CUSTO_PRODUCAO|"
                    Ds_Cabecalho = Ds_Cabecalho & vbCrLf & "|0|2|CODIGO_MATERIAL_CONSUMO|DS_MATERIAL_CONSUMO|UNIDADE|QUANTIDADE|VALOR_CUSTO_CONSUMO|"
                    Ds_Cabecalho = Ds_Cabecalho & vbCrLf & "|0|3|TOTAL_QUANTIDADE_CONSUMIDA|TOTAL_VALOR_CONSUMO|"
                    Ds_Cabecalho = Ds_Cabecalho & vbCrLf & "|0|4|TOTAL_QUANTIDADE_PRODUZIDA|TOTAL_VALOR_PRODUZIDO|"

                    Ds_Cabecalho = Ds_Cabecalho & vbCrLf & "|0|8|TOTAL_FINAL_QUANTIDADE_CONSUMIDA|TOTAL_FINAL_VALOR_CONSUMIDO|"
                    Ds_Cabecalho = Ds_Cabecalho & vbCrLf & "|0|9|TOTAL_FINAL_QUANTIDADE_PRODUZIDA|TOTAL_FINAL_VALOR_PRODUZIDO|"

                    ' Grava Cabeçalho do Documento
                    txw_arquivo_texto.WriteLine(Ds_Cabecalho)
                Else
                    .Close()
                    txw_arquivo_texto.Close()
                    Call Procedures.Loading_Fim()
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Sistema Empresarial")
                    Exit Sub
                End If

                .MoveFirst()

                Do While Not .EOF

                    ' These per-material totals are declared inside the loop so they start again
                    ' at zero for each produced material.
                    Dim Sm_Custo_Consumido As Decimal = 0
                    Dim Quantia_Consumida As Decimal = 0
                    Dim Sm_Custo_Produzido As Decimal = 0
                    Dim Quantia_Produzido As Decimal = 0

                    arquivo = "|1|"
                    arquivo = arquivo & .Fields("CD_MATERIAL").Value
                    arquivo = arquivo & "|"
                    arquivo = arquivo & .Fields("DESC_MATERIAL").Value
                    arquivo = arquivo & "|"
                    arquivo = arquivo & .Fields("DESC_UNIDADE").Value
                    arquivo = arquivo & "|"
                    arquivo = arquivo & .Fields("SOMA_QUANTIDADE").Value
                    arquivo = arquivo & "|"
                    arquivo = arquivo & .Fields("SOMA_CUSTO").Value
                    arquivo = arquivo & "|"

                    ' Adds the already-summed values from this grouped row; with one row per
                    ' material, these equal SOMA_CUSTO and SOMA_QUANTIDADE.
                    Sm_Custo_Produzido += .Fields("SOMA_CUSTO").Value
                    Quantia_Produzido += .Fields("SOMA_QUANTIDADE").Value

                    txw_arquivo_texto.WriteLine(arquivo)

                    With Tb_Interna

                        ' Consumed items of the current produced material, one row per consumed
                        ' material code, description and unit. Rows with a null consumption code,
                        ' which are the produced rows, are left out.
                        trc_string = "SELECT CD_MATERIAL_CONSUMO, DS_MATERIAL_CONSUMO, " & _
                            "DS_UNIDADE_CONSUMO, SUM(NR_QUANTIDADE_CONSUMO) QUANTIA_CONSUMO, " & _
                            "SUM(VL_CUSTO_CONSUMO) SOMA_CUSTO_CONSUMO " & _
                            "FROM SRE_TMP_ORDEM_PRODUCAO  WHERE CD_MATERIAL = " & Tb_Principal.Fields("CD_MATERIAL").Value & _
                            " AND CD_USUARIO = " & Variaveis.Codigo_Usuario & _
                            " AND CD_MATERIAL_CONSUMO IS NOT NULL " & _
                            " GROUP BY CD_MATERIAL_CONSUMO, DS_MATERIAL_CONSUMO, DS_UNIDADE_CONSUMO " & _
                            " ORDER BY CD_MATERIAL_CONSUMO "

                        .Open(trc_string, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        If .RecordCount > 0 Then
                            .MoveFirst()
                            Do While Not .EOF
                                arquivo = "|2|"
                                arquivo = arquivo & .Fields("CD_MATERIAL_CONSUMO").Value
                                arquivo = arquivo & "|"
                                arquivo = arquivo & .Fields("DS_MATERIAL_CONSUMO").Value
                                arquivo = arquivo & "|"
                                arquivo = arquivo & .Fields("DS_UNIDADE_CONSUMO").Value
                                arquivo = arquivo & "|"
                                arquivo = arquivo & .Fields("QUANTIA_CONSUMO").Value
                                arquivo = arquivo & "|"
                                arquivo = arquivo & .Fields("SOMA_CUSTO_CONSUMO").Value
                                arquivo = arquivo & "|"

                                Sm_Custo_Consumido += .Fields("SOMA_CUSTO_CONSUMO").Value
                                Quantia_Consumida += .Fields("QUANTIA_CONSUMO").Value

                                ' Moving to the next row before WriteLine is harmless, because the
                                ' line was already built from the current row.
                                .MoveNext()

                                txw_arquivo_texto.WriteLine(arquivo)

                            Loop

                        End If

                        .Close()

                    End With

                    Total_Quantidade_Movimentada_Consumida = Total_Quantidade_Movimentada_Consumida + Quantia_Consumida
                    Total_Quantidade_Movimentada_Produzida = Total_Quantidade_Movimentada_Produzida + Quantia_Produzido
                    Total_Valor_Movimentado_Consumida = Total_Valor_Movimentado_Consumida + Sm_Custo_Consumido
                    Total_Valor_Movimentado_Produzida = Total_Valor_Movimentado_Produzida + Sm_Custo_Produzido

                    ' Writes the subtotals: type 3 for consumption and type 4 for production. For
                    ' example, a material with quantity 10 and cost 50 that consumed items costing
                    ' 12 and 18, at 4 and 6 units, gives |3|10|30| followed by |4|10|50|. Decimals
                    ' are converted to text with the current culture's format.
                    arquivo = "|3|" & Quantia_Consumida & "|" & Sm_Custo_Consumido & "|"
                    arquivo = arquivo & vbCrLf & "|4|" & Quantia_Produzido & "|" & Sm_Custo_Produzido & "|"

                    txw_arquivo_texto.WriteLine(arquivo)

                    ' The progress bar maximum equals the number of produced materials, so it
                    ' fills up exactly when the loop ends.
                    Progress_Bar.Value += CInt(1)

                    '   Movimenta Para o Próximo Registro 
                    .MoveNext()

                Loop

            End With

            ' Grand totals are written once after the loop: type 8 for consumption and type 9 for
            ' production.
            arquivo = "|8|" & Total_Quantidade_Movimentada_Consumida & "|" & Total_Valor_Movimentado_Consumida & ""
            arquivo = arquivo & vbCrLf & "|9|" & Total_Quantidade_Movimentada_Produzida & "|" & Total_Valor_Movimentado_Produzida & ""

            txw_arquivo_texto.WriteLine(arquivo)

            ' Fecha Tabela Principal Utilizada na Leitura dos Dados 
            Tb_Principal.Close()

            ' Grava a Data e Hora do Fim da Geração 
            Dt_Hora_Fim_Geracao = Now()

            ' Define Tempo Decorrido 
            Dt_Hora_Decorrida = Dt_Hora_Fim_Geracao.Subtract(Dt_Hora_Inicio_Processo)

            ' Finaliza Splash screen 
            Procedures.Loading_Fim()

            ' The success message appears before the log entries are added and before the writer
            ' is closed.
            MsgBox("Processo Concluído Com Sucesso.", vbInformation + vbOKOnly, "Sistema Empresarial")

            '   Grava LOG de Processamento
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            ' The log lists the file path and the elapsed time in seconds, to six decimal places.
            TreeView.Nodes.Add("Arquivo Gerado: " & Variaveis.Ds_Nome_Arquivo & "")
            TreeView.Nodes.Add("Tempo decorrido: " & Dt_Hora_Decorrida.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            txw_arquivo_texto.Close()

        Catch ex As Exception
            ' The writer is closed only if File.CreateText had already run; the splash screen is
            ' always ended, and the error is reported with this method's name.
            If txw_arquivo_texto IsNot Nothing Then txw_arquivo_texto.Close()
            Procedures.Loading_Fim()
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

End Class
