' Exports the almoxarifado stock movement ledger for a period to a pipe-delimited text file. It
' builds a company, branch and date filter from the form fields, deletes this user's rows from the
' working table and refills it from the kardex source. It then walks three nested recordsets:
' distinct materials, each material's almoxarifados, and each movement row. A block of type-0
' lines describes the layout, and each level then writes its own record type (1, 2, 3), with a
' type-9 totals line closing each material/almoxarifado pair. The progress bar, status label,
' loading indicator and tree view report progress, and any exception closes the file and is passed
' to Trata_Erros.
Imports ADODB
Imports System.IO
Imports System.Math

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis"

#End Region

    ''' <summary>
    ''' Reads txt_Empresa, txt_Filial, txt_DtInicial and txt_DtFinal, plus the fields
    ''' Codigo_Usuario, Ds_Caminho_Padrao, Dt_Inicial and Dt_Final, and sets Ds_Nome_Arquivo to the
    ''' file it writes.
    ''' </summary>
    Sub Kardex_Movimentacao_Almoxarifado()
        ' Declared outside the Try so the Catch block can close the file if anything fails after
        ' it is created.
        Dim StreamW As StreamWriter = Nothing
        Try
            Call Loading_Inicia()
            ' Static keeps the variable between calls, but the next line reassigns Now on every
            ' run, so the elapsed time always starts from this call.
            Static Dt_Inicio As DateTime
            Dt_Inicio = Now
            ' Also Static, but it is overwritten with Now before the subtraction, so no earlier
            ' value is ever used.
            Static Dt_Termino As DateTime = Nothing
            Dim vTempo As TimeSpan = Nothing
            Dim Vl_Entrada As Decimal
            Dim Vl_Saida As Decimal
            Dim Vl_Total As Decimal

            Dim ER_Codigo_Material As String

            Dim CriterioFilial As String
            Dim CD_Filial As String
            Dim Dst_Local_Estoque As String

            Dim Rst_Movimento_Kardex As Recordset
            Dim Rst_Linha_Conta_Contabil As Recordset
            Dim Rst_Movimento_Kardex_Da_Conta As Recordset
            Dim SQL As String

            '  Zerando Startp Bar...
            Progress_Bar.Minimum = 0
            ' Resets the bar before the maximum is known; the maximum is set later to the number
            ' of materials.
            Progress_Bar.Value = 0

            CriterioFilial = String.Empty
            SQL = String.Empty
            ER_Codigo_Material = String.Empty
            Vl_Entrada = 0
            Vl_Saida = 0
            Vl_Total = 0
            CD_Filial = String.Empty

            'Aqui é para verificar se será para toda uma filial ou para diversas
            If Trim(txt_Filial.Text) = "" Then
                ' With no branch typed, every branch of the company is collected and all of them
                ' are included in the filter.
                Dim Rst_Filial As New Recordset
                With Rst_Filial
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                SQL = "SELECT CD_FILIAL, DS_FILIAL " &
                      "FROM DBO.TBL_EMPRESAS_FILIAIS " &
                      "WHERE CD_EMPRESA = " & CLng(txt_Empresa.Text) & ""

                Call Abrir_RecordSet(Rst_Filial, SQL)

                SQL = String.Empty

                ' With several branches the codes are joined with ";" and the trailing separator
                ' is cut off, for example rows 1, 2, 3 give "1;2;3".
                If Rst_Filial.RecordCount > 1 Then
                    CD_Filial = ""
                    While Rst_Filial.EOF = False
                        CD_Filial = CD_Filial & Rst_Filial.Fields.Item("CD_FILIAL").Value & ";"
                        Rst_Filial.MoveNext()
                    End While
                    CD_Filial = Mid(CD_Filial, 1, Len(CD_Filial) - 1)
                Else
                    ' Single-branch case reads the current row directly; if the company has no
                    ' branches, reading a field at EOF raises an ADO error that ends in the Catch
                    ' block.
                    CD_Filial = Rst_Filial.Fields.Item("CD_FILIAL").Value
                End If

                'Fechando Tabela Filial
                Rst_Filial.Close()
                Rst_Filial = Nothing

                ' Replace turns "1;2;3" into "(CD_FILIAL = 1 OR CD_FILIAL = 2 OR CD_FILIAL = 3)
                ' AND (CD_EMPRESA = 5)" for company 5.
                CriterioFilial = "(CD_FILIAL = " & Replace(CD_Filial, ";", " OR CD_FILIAL = ") & ") AND " &
                                 "(CD_EMPRESA =  " & CLng(txt_Empresa.Text) & ")"
            Else
                ' CLng raises on non-numeric text, which sends the run to the Catch block before
                ' anything is deleted or written.
                CriterioFilial = " (CD_FILIAL = " & CLng(txt_Filial.Text) & ") AND " &
                                 "(CD_EMPRESA =  " & CLng(txt_Empresa.Text) & ")"
                CD_Filial = txt_Filial.Text
            End If

            ' Only launches with a positive code are copied into the working table.
            CriterioFilial = CriterioFilial & " AND (CD_LANCAMENTO > 0)"

            ' CDate parses the text boxes with the current culture, and the yyyy-MM-dd text passed
            ' to CONVERT keeps the server side independent of that culture; BETWEEN includes both
            ' ends.
            CriterioFilial = CriterioFilial & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' Alterar Titulo do Status...
            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."

            'Para Exibir novos Dados no Componente
            Application.DoEvents()

            'Limpando Tabela Temporaria
            CnBanco.Execute("DELETE FROM DBO.TMP_KARDEX_ALMOXARIFADO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            'Alterar Titulo do Status...
            frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Kardex Almoxarifado - Saída."

            'Para Exibir novos Dados no Componente
            Application.DoEvents()

            'INSERINDO DADOS NA TABELA TEMPORARIA PARA TRABALHO DE ENTRADAS E SAIDAS
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX_ALMOXARIFADO(CD_USUARIO," &
                                                                    "         CD_TRANSFERENCIA," &
                                                                    " CD_EMPRESA," &
                                                                    " CD_FILIAL," &
                                                                    " CD_ORIGEM," &
                                                                    " DS_ORIGEM," &
                                                                    " CD_ITEM," &
                                                                    " CD_MATERIAL," &
                                                                    " DS_MATERIAL," &
                                                                    " CD_ALMOXARIFADO," &
                                                                    " DT_TRANSFERENCIA," &
                                                                    " NR_ENTRADA," &
                                                                    " NR_SAIDA)" &
                            " SELECT " & vbTab & vbTab & vbTab & "                 " & Codigo_Usuario & ", CD_LANCAMENTO," &
                            "    CD_EMPRESA," &
                            " CD_FILIAL," &
                            " CD_ORIGEM," &
                            " DS_ORIGEM," &
                            " CD_ITEM," &
                            " CD_MATERIAL," &
                            " DS_MATERIAL," &
                            " CD_ALMOXARIFADO," &
                            " DT_LANCAMENTO," &
                            "    NR_ENTRADA," &
                            " NR_SAIDA" &
                            " FROM DBO.SRE_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO" &
                            " WHERE (" & CriterioFilial & ")")

            ' Server date and time are used to stamp the file name, so runs for the same period
            ' get distinct names.
            Dst_Local_Estoque = Busca_DataHora_Servidor(1)

            ' Slashes cannot appear in a Windows file name, so they are replaced with underscores.
            Dst_Local_Estoque = Replace(Dst_Local_Estoque, "/", "_")

            ' Ds_Nome_Arquivo is a class field and is read again for the tree view summary at the
            ' end.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Movimento_Kardex_Almoxarifado_" & Dt_Inicial & "--" & Dt_Final & "___" & Dst_Local_Estoque & ".txt"

            ' Removes a file with the same name left by an earlier run before a new one is
            ' created.
            If File.Exists(Ds_Nome_Arquivo) Then
                File.Delete(Ds_Nome_Arquivo)
            End If

            StreamW = File.CreateText(Ds_Nome_Arquivo)

            ' All three recordsets use client-side cursors, so RecordCount returns the real row
            ' count that the progress bar and the empty check depend on.
            Rst_Movimento_Kardex = New Recordset
            With Rst_Movimento_Kardex
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Rst_Linha_Conta_Contabil = New Recordset
            With Rst_Linha_Conta_Contabil
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Rst_Movimento_Kardex_Da_Conta = New Recordset
            With Rst_Movimento_Kardex_Da_Conta
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Movimento_Kardex

                ' One row per material; MAX picks a single description when a code has different
                ' descriptions across rows.
                SQL = " SELECT CD_MATERIAL," &
                      " MAX(DS_MATERIAL) DESC_MATERIAL" &
                      " FROM SRE_TMP_KARDEX_ALMOXARIFADO" &
                      " WHERE CD_USUARIO = " & Codigo_Usuario &
                      " GROUP BY CD_MATERIAL" &
                      " ORDER BY CD_MATERIAL"

                ' With a client cursor ADO supplies a static cursor whatever cursor type is
                ' requested.
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                ' One progress step per material, matching the single increment at the end of each
                ' outer loop pass.
                If .RecordCount > 0 Then
                    ' Definindo Máximo da Progress Bar...
                    Progress_Bar.Maximum = .RecordCount

                    'Definir o formato dos Dados da Linha...
                    ER_Codigo_Material = "|0|1|CODIGO_MATERIAL|DESCRICAO_MATERIAL|"
                    ' The four type-0 lines describe the field order of record types 1, 2, 3 and 9
                    ' that follow.
                    ER_Codigo_Material = ER_Codigo_Material & vbNewLine & "|0|2|CODIGO_ALMOXARIFADO|DESCRICAO_ALMOXARIFADO|"
                    ER_Codigo_Material = ER_Codigo_Material & vbNewLine & "|0|3|CODIGO_EMPRESA|CODIGO_FILIAL|ORIGEM|CODIGO_TRANSFERENCIA|DATA_TRANSFERENCIA|NR_ENTRADA|NR_SAIDA|"
                    ER_Codigo_Material = ER_Codigo_Material & vbNewLine & "|0|9|CODIGO_MATERIAL|CODIGO_ALMOXARIFADO|NR_ENTRADAS|NR_SAIDAS|NR_FINAL|"

                    ' The whole header block goes out in one WriteLine because the lines are
                    ' already joined with vbNewLine.
                    StreamW.WriteLine(ER_Codigo_Material)
                Else
                    'Fechando Tabela...
                    .Close()

                    ' Only the outer recordset is open at this point, so only it is closed; the
                    ' text file already created is closed empty and stays on disk.
                    Call Loading_Fim()

                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")
                    StreamW.Close()
                    Exit Sub
                End If

                ' Restarts at the first material so the loop covers every row counted above.
                .MoveFirst()

                While .EOF = False
                    'Montagem dos Dados para Visualização da Linha
                    ER_Codigo_Material = "|1|" & Rst_Movimento_Kardex.Fields.Item("CD_MATERIAL").Value & "|" & Rst_Movimento_Kardex.Fields.Item("DESC_MATERIAL").Value
                    ' Type 1 opens a material block; its almoxarifado lines follow until the next
                    ' material.
                    StreamW.WriteLine(ER_Codigo_Material)

                    With Rst_Linha_Conta_Contabil

                        ' Material code is concatenated without quotes, so SQL compares it as a
                        ' number.
                        SQL = " SELECT CD_ALMOXARIFADO," &
                              " MAX(DS_ALMOXARIFADO) DESC_ALMOXARIFADO" &
                              " FROM SRE_TMP_KARDEX_ALMOXARIFADO" &
                              " WHERE CD_MATERIAL = " & Rst_Movimento_Kardex.Fields.Item("CD_MATERIAL").Value &
                              " AND CD_USUARIO = " & Codigo_Usuario &
                              "GROUP BY CD_ALMOXARIFADO" &
                              " ORDER BY CD_ALMOXARIFADO "
                        .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    End With

                    With Rst_Linha_Conta_Contabil
                        ' The material came from this user's rows in the same table, so at least
                        ' one almoxarifado group exists here.
                        .MoveFirst()

                        Do While .EOF = False

                            ' Type 2 opens an almoxarifado block inside the current material.
                            ER_Codigo_Material = "|2|" & Rst_Linha_Conta_Contabil.Fields.Item("CD_ALMOXARIFADO").Value & "|" & Rst_Linha_Conta_Contabil.Fields.Item("DESC_ALMOXARIFADO").Value

                            StreamW.WriteLine(ER_Codigo_Material)

                            'Inicializando Contadores
                            Vl_Total = 0
                            ' Counters restart for each almoxarifado so each type-9 line holds the
                            ' totals of one material/almoxarifado pair only.
                            Vl_Saida = 0
                            Vl_Entrada = 0

                            With Rst_Movimento_Kardex_Da_Conta

                                ' No ORDER BY, so the type-3 lines follow the row order the server
                                ' returns.
                                SQL = " SELECT CD_EMPRESA," &
                                      " CD_FILIAL," &
                                      " DS_ORIGEM," &
                                      " CD_TRANSFERENCIA," &
                                      " DT_TRANSFERENCIA," &
                                      " NR_ENTRADA," &
                                      " NR_SAIDA" &
                                      " FROM SRE_TMP_KARDEX_ALMOXARIFADO" &
                                      " WHERE CD_USUARIO = " & Codigo_Usuario &
                                      " AND CD_MATERIAL = " & Rst_Movimento_Kardex.Fields.Item("CD_MATERIAL").Value &
                                      " AND CD_ALMOXARIFADO = " & Rst_Linha_Conta_Contabil.Fields.Item("CD_ALMOXARIFADO").Value & ""

                                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            End With

                            With Rst_Movimento_Kardex_Da_Conta

                                ' Movement rows are read for the pair currently selected in the
                                ' two outer recordsets.
                                .MoveFirst()
                                While .EOF = False

                                    ' Type 3 fields follow the header layout: company, branch,
                                    ' origin, transfer code, date, entrada, saida, with a closing
                                    ' pipe.
                                    ER_Codigo_Material = "|3|"
                                    ER_Codigo_Material = ER_Codigo_Material & Rst_Movimento_Kardex_Da_Conta.Fields.Item("CD_EMPRESA").Value
                                    ER_Codigo_Material = ER_Codigo_Material & "|"
                                    ER_Codigo_Material = ER_Codigo_Material & Rst_Movimento_Kardex_Da_Conta.Fields.Item("CD_FILIAL").Value
                                    ER_Codigo_Material = ER_Codigo_Material & "|"
                                    ER_Codigo_Material = ER_Codigo_Material & Rst_Movimento_Kardex_Da_Conta.Fields.Item("DS_ORIGEM").Value
                                    ER_Codigo_Material = ER_Codigo_Material & "|"
                                    ER_Codigo_Material = ER_Codigo_Material & Rst_Movimento_Kardex_Da_Conta.Fields.Item("CD_TRANSFERENCIA").Value
                                    ER_Codigo_Material = ER_Codigo_Material & "|"
                                    ' The date is written with the default string conversion of
                                    ' the field value, so its format follows the machine culture.
                                    ER_Codigo_Material = ER_Codigo_Material & Rst_Movimento_Kardex_Da_Conta.Fields.Item("DT_TRANSFERENCIA").Value
                                    ER_Codigo_Material = ER_Codigo_Material & "|"
                                    ER_Codigo_Material = ER_Codigo_Material & Rst_Movimento_Kardex_Da_Conta.Fields.Item("NR_ENTRADA").Value
                                    ER_Codigo_Material = ER_Codigo_Material & "|"
                                    ER_Codigo_Material = ER_Codigo_Material & Rst_Movimento_Kardex_Da_Conta.Fields.Item("NR_SAIDA").Value
                                    ER_Codigo_Material = ER_Codigo_Material & "|"

                                    StreamW.WriteLine(ER_Codigo_Material)

                                    ' Sums are kept as Decimal, so quantities with fractions are
                                    ' not rounded.
                                    Vl_Entrada += Rst_Movimento_Kardex_Da_Conta.Fields.Item("NR_ENTRADA").Value
                                    Vl_Saida += Rst_Movimento_Kardex_Da_Conta.Fields.Item("NR_SAIDA").Value

                                    .MoveNext()
                                End While

                            End With

                            ' Example: entries of 10 and 5 and one exit of 3 give Vl_Entrada 15,
                            ' Vl_Saida 3, Vl_Total 12 and the line "|9|material|almox|15|3|12|".
                            Vl_Total = Vl_Entrada - Vl_Saida

                            ER_Codigo_Material = "|9|" & Rst_Movimento_Kardex.Fields.Item("CD_MATERIAL").Value &
                                                "|" & Rst_Linha_Conta_Contabil.Fields.Item("CD_ALMOXARIFADO").Value &
                                                "|" & Vl_Entrada &
                                                "|" & Vl_Saida &
                                                "|" & Vl_Total &
                                                "|"

                            StreamW.WriteLine(ER_Codigo_Material)

                            ' An ADO recordset cannot be reopened while open, so the object is
                            ' closed before the next almoxarifado reuses it.
                            Rst_Movimento_Kardex_Da_Conta.Close()

                            Rst_Linha_Conta_Contabil.MoveNext()
                        Loop
                    End With

                    'Fechando Tabela...
                    Rst_Linha_Conta_Contabil.Close()

                    ' Advances to the next material only after all its almoxarifado blocks are
                    ' written, which keeps material blocks contiguous in the file.
                    Rst_Movimento_Kardex.MoveNext()

                    ' Acrescentando Valor.....
                    Progress_Bar.Value += 1
                End While
            End With

            'Fechando Tabela...
            Rst_Movimento_Kardex.Close()

            Dt_Termino = Now

            ' Elapsed time covers everything from the start of the call, including the table
            ' refill and the file writing.
            vTempo = Dt_Termino.Subtract(Dt_Inicio)

            Call Loading_Fim()

            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            ' Nodes are appended, not cleared, so each run adds its own summary, and the empty
            ' node at the end separates it from the next one.
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo & "")
            ' Seconds are shown with six decimals from TimeSpan.TotalSeconds.
            TreeView.Nodes.Add("Tempo decorrido: " & vTempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' Closing flushes the buffered lines to disk; before this the file may be incomplete.
            StreamW.Close()

        Catch ex As Exception
            ' Closes the file on failure so the handle is released; the lines written so far stay
            ' in the file.
            If StreamW IsNot Nothing Then StreamW.Close()
            Call Loading_Fim()
            ' The method name is added through reflection so the error report shows which routine
            ' failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
