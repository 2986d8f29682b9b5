' Exports the accounting entries of a date range to a pipe-delimited text file, with one block per
' calendar day. The routine first copies the filtered rows into a temporary table tagged with the
' current user code. It then reads the distinct days from that table and, for each day, reads that
' day's entries ordered by document number. Each day yields a type 1 line with the date, one type
' 2 line per entry and a type 3 line with the day's sum. The form's date, company and branch text
' boxes drive the filter, while the progress bar, status bar and tree view report progress and
' results.
Imports ADODB

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CDate reads txt_DtInicial and txt_DtFinal while the filter is built, so text that is not a
    ''' date raises an error that the Catch block reports before any table row is deleted.
    ''' </summary>
    Public Sub Lancamentos_Contabeis_Data()

        ' Declared outside the Try so the Catch block can close the writer when a failure happens
        ' after the file was created.
        Dim Arquivo_Texto As System.IO.StreamWriter = Nothing

        Try


            Call Loading_Inicia()

            ' Static keeps the variable between calls, but it is reset to Now on every run, so the
            ' elapsed time shown at the end covers only this run.
            Static Dt_Inicio As Date

            Dt_Inicio = Now

            Static Dt_Fim As Date = Date.MinValue


            Dim Dt_Resultado As TimeSpan

            Dim Ds_Sql As String

            Dim Ds_Periodos_Exportados As String

            Dim Ds_Cabecalho As String

            Dim Ds_Linha As String

            Dim Valor_Total_Movimento As Decimal

            Dim Dt_Data_Emissao As String


            Progress_Bar.Minimum = 0

            Progress_Bar.Value = 0

            Ds_Sql = String.Empty

            Ds_Periodos_Exportados = String.Empty

            Ds_Cabecalho = String.Empty

            Dt_Data_Emissao = String.Empty

            Valor_Total_Movimento = 0

            Dt_Data_Emissao = String.Empty

            Dim Rs_Arq As Recordset
            Dim Rs_Detalhes As Recordset

            ' The upper bound is midnight of the day after the final date, so every entry of the
            ' final day is included. The text boxes are parsed with CDate under the current culture.
            Dim Ds_SQL_Filtro As String

            ' Filtra Parâmetros

            Ds_SQL_Filtro = "(CD_LANCAMENTO > 0)" & " AND " & "(DT_LANCAMENTO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " & "DT_LANCAMENTO < DATEADD(DAY, 1, CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))" & " "

            If Trim(txt_Empresa.Text).Length > 0 Then

                ' Val reads leading digits and yields 0 for non-numeric text, so "12abc" filters
                ' on company 12 and "abc" on company 0 instead of failing.
                Ds_SQL_Filtro = Ds_SQL_Filtro & " AND " & "CD_EMPRESA = " & CLng(Val(txt_Empresa.Text)) & ""

            End If

            If Trim(txt_Filial.Text).Length > 0 Then

                Ds_SQL_Filtro = Ds_SQL_Filtro & " AND " & "CD_FILIAL = " & CLng(Val(txt_Filial.Text)) & ""

            End If

            ' Montagem da SQL de Consulta

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."

            ' DoEvents lets the status text repaint before the long database statements below
            ' block the UI thread.
            System.Windows.Forms.Application.DoEvents()

            ' Limpeza das Informações Temporárias de Processamentos Anteriores

            CnBanco.Execute("DELETE FROM DBO.TMP_CONTABIL_LANCAMENTOS_CTB " & "WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            ' The delete removed only this user's rows, so other users' data in the shared
            ' temporary table is untouched and a rerun does not duplicate rows; the insert below
            ' tags every copied row with the same user code.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Lançamentos Contábeis."

            System.Windows.Forms.Application.DoEvents()

            ' Insere no banco as informações a serem exportadas

            CnBanco.Execute("INSERT INTO DBO.TMP_CONTABIL_LANCAMENTOS_CTB " & "(CD_USUARIO, " & "        CD_LANCAMENTO, " & "CD_FILIAL, " & "CD_EMPRESA, " & "CD_ORIGEM, " & "CD_CONTA_CREDITO, " & "CD_CONTA_DEBITO, " & "DS_CONTA_CREDITO, " & "DS_CONTA_DEBITO, " & "CD_ENTIDADE, " & "DT_LANCAMENTO, " & "DS_TEXTO, " & "DS_COMPLEMENTO, " & "NR_DOCUMENTO, " & "NR_PARCELA, " & "CD_ITEM_PARCELA, " & "VL_LANCAMENTO) " & "SELECT " & vbTab & vbTab & vbTab & vbTab & "                   " & Codigo_Usuario & ", " & "CD_LANCAMENTO, " & "CD_FILIAL, " & "CD_EMPRESA, " & "CD_ORIGEM, " & "CD_CONTA_CREDITO, " & "CD_CONTA_DEBITO, " & "DS_CONTA_CREDITO, " & "DS_CONTA_DEBITO, " & "CD_ENTIDADE, " & "DT_LANCAMENTO, " & "DS_TEXTO, " & "DS_COMPLEMENTO, " & "NR_DOCUMENTO, " & "NR_PARCELA, " & "CD_ITEM_PARCELA, " & "VL_LANCAMENTO " & "FROM DBO.SRE_CONTABIL_LANCAMENTOS_CTB " & "WHERE (" & Ds_SQL_Filtro & ")")


            ' Cria Arquivo para Exportação

            Dim Ds_Hora_Fim As String

            Ds_Hora_Fim = Busca_DataHora_Servidor(1)

            ' The server date-time becomes the file name suffix; slashes are replaced because they
            ' would act as folder separators in the path.
            Ds_Hora_Fim = Replace(Ds_Hora_Fim, "/", "_")

            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Lancamentos_Contabeis__" & Dt_Inicial & "--" & Dt_Final & "___" & Ds_Hora_Fim & ".txt"

            If System.IO.File.Exists(Ds_Nome_Arquivo) Then

                System.IO.File.Delete(Ds_Nome_Arquivo)

            End If

            ' CreateText opens the file for writing as UTF-8 text.
            Arquivo_Texto = System.IO.File.CreateText(Ds_Nome_Arquivo)

            ' Processa Exportação das Informações Cadastrais, uma a uma, conforme ordem definida no Layout do Arquivo


            Rs_Arq = New Recordset

            Rs_Arq.ActiveConnection = CnBanco

            ' A client-side cursor makes RecordCount return the real row count, which the
            ' emptiness test and the progress bar maximum rely on.
            Rs_Arq.CursorLocation = CursorLocationEnum.adUseClient

            Rs_Detalhes = New Recordset

            Rs_Detalhes.ActiveConnection = CnBanco

            Rs_Detalhes.CursorLocation = CursorLocationEnum.adUseClient


            With Rs_Arq

                ' Informações a serem geradas no Arquivo de Exportação

                Ds_Sql = " SELECT CONVERT(DATE, DT_LANCAMENTO) AS DT_LANCAMENTO FROM TMP_CONTABIL_LANCAMENTOS_CTB " & "WHERE CD_USUARIO = " & Codigo_Usuario & " GROUP BY CONVERT(DATE, DT_LANCAMENTO) ORDER BY CONVERT(DATE, DT_LANCAMENTO)"

                ' One row comes back per calendar day that has entries, in ascending order, so the
                ' progress bar advances once per day written.
                .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)


                If .RecordCount > 0 Then

                    Progress_Bar.Maximum = .RecordCount

                    ' Cabeçalho

                    Ds_Cabecalho = "|0|1|DATA_DE_REFERENCIA|"

                    ' Each |0| header line documents a layout; its second number is the record
                    ' type that the later data lines start with, followed by that type's column
                    ' names.
                    Ds_Cabecalho = Ds_Cabecalho & vbNewLine & "|0|2|NUMERO_DOCUMENTO|CODIGO_CONTA_DEBITO|DESCRICAO_CONTA_DEBITO|CODIGO_CONTA_CREDITO|DESCRICAO_CONTA_CREDITO|VALOR|"

                    Ds_Cabecalho = Ds_Cabecalho & vbNewLine & "|0|3|VALOR_TOTAL_DATA|"

                    Ds_Cabecalho = Ds_Cabecalho & vbNewLine & "|0|9|VALOR_TOTAL_LANCAMENTOS|"

                    Arquivo_Texto.WriteLine(Ds_Cabecalho)

                Else

                    ' Sai Fora da Exportação Caso não ocorram Informações a serem repassadas.

                    Rs_Arq.Close()

                    ' On this path the file already created is closed with nothing written, and
                    ' Exit Sub skips the Loading_Fim after the Try block, so it is called here
                    ' instead.
                    Arquivo_Texto.Close()

                    Loading_Fim()

                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")

                    Exit Sub

                End If


                .MoveFirst()


                Do While Not .EOF

                    ' Informações Detalhe

                    Progress_Bar.Value += 1

                    Valor_Total_Movimento = 0


                    ' Substring(0, 10) keeps the first ten characters of the day's text; a shorter
                    ' text makes Substring throw, and the Catch block reports it.
                    Dt_Data_Emissao = Rs_Arq.Fields("DT_LANCAMENTO").Value.ToString

                    Ds_Linha = "|1|" & Dt_Data_Emissao.Substring(0, 10) & ""

                    Arquivo_Texto.WriteLine(Ds_Linha)

                    With Rs_Detalhes

                        ' The date is parsed back with CDate under the same culture, so the time
                        ' part is gone. The range matches every row of that day, whatever its
                        ' time part.
                        Ds_Sql = " SELECT " & _
                                      " * " & _
                                 " FROM TMP_CONTABIL_LANCAMENTOS_CTB" &
                                 " WHERE CD_USUARIO = " & " " & Codigo_Usuario &
                                   " AND " &
                                        "(DT_LANCAMENTO >= CONVERT(DATETIME, '" & Format(CDate(Dt_Data_Emissao), "yyyy-MM-dd") & "', 102) AND DT_LANCAMENTO < DATEADD(DAY, 1, CONVERT(DATETIME, '" & Format(CDate(Dt_Data_Emissao), "yyyy-MM-dd") & "', 102)))" &
                                     " ORDER BY NR_DOCUMENTO "

                        ' The detail rows come from the same temporary table the day list was
                        ' grouped from, so each day has at least one row and MoveFirst always
                        ' finds a record.
                        .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                        .MoveFirst()

                        Do While Not .EOF
                            ' Montagem da Linha com base no Layout definido.

                            Ds_Linha = "|2|"

                            Ds_Linha = Ds_Linha & .Fields("NR_DOCUMENTO").Value

                            Ds_Linha = Ds_Linha & "|"

                            Ds_Linha = Ds_Linha & Rs_Detalhes.Fields("CD_CONTA_DEBITO").Value

                            Ds_Linha = Ds_Linha & "|"

                            Ds_Linha = Ds_Linha & Trim(Rs_Detalhes.Fields("DS_CONTA_DEBITO").Value.ToString)

                            Ds_Linha = Ds_Linha & "|"

                            Ds_Linha = Ds_Linha & Rs_Detalhes.Fields("CD_CONTA_CREDITO").Value

                            Ds_Linha = Ds_Linha & "|"

                            Ds_Linha = Ds_Linha & Trim(Rs_Detalhes.Fields("DS_CONTA_CREDITO").Value.ToString)

                            Ds_Linha = Ds_Linha & "|"

                            ' The & operator formats the value under the current culture, so the
                            ' decimal separator in the file follows the machine's settings.
                            Ds_Linha = Ds_Linha & Rs_Detalhes.Fields("VL_LANCAMENTO").Value

                            Ds_Linha = Ds_Linha & "|"

                            Arquivo_Texto.WriteLine(Ds_Linha)


                            ' Soma Valor Tptal Por Data

                            Valor_Total_Movimento += Rs_Detalhes.Fields("VL_LANCAMENTO").Value

                            .MoveNext()

                        Loop

                        ' The total was reset to zero at the start of this day, so the type 3 line
                        ' carries only this day's sum; entries of 100.50 and 49.50 give a line
                        ' holding 150 in the culture's number format.
                        Ds_Linha = "|3|" & Valor_Total_Movimento & ""

                        Arquivo_Texto.WriteLine(Ds_Linha)

                    End With

                    ' Closing the details recordset lets the next iteration reopen it with the
                    ' next day's query, since Open on an already open recordset raises an error.
                    Rs_Detalhes.Close()

                    .MoveNext()

                Loop

            End With

            Rs_Arq.Close()

            Dt_Fim = Now

            ' Elapsed time comes from the client clock, unlike the file name suffix, which uses
            ' the server clock.
            Dt_Resultado = Dt_Fim.Subtract(Dt_Inicio)

            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            ' Imprime Informações na Tela sobre a Exportação dos Dados.

            TreeView.Nodes.Add("Informações da Geração do Arquivo")

            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo & "")

            TreeView.Nodes.Add("Tempo decorrido: " & Dt_Resultado.TotalSeconds.ToString("0.000000") & " segundos")

            TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            TreeView.Nodes.Add("")

            ' The writer is closed only after the success message and the tree view entries, so
            ' its buffered lines are flushed to disk at this point.
            Arquivo_Texto.Close()

        Catch Ex As Exception

            ' Closing the writer leaves the lines written so far in a partial file, and
            ' Loading_Fim ends the loading indicator before the error is reported.
            If Arquivo_Texto IsNot Nothing Then Arquivo_Texto.Close()

            Loading_Fim()

            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

        ' Runs after both normal completion and the Catch block, but not after the Exit Sub on the
        ' empty-data path.
        Loading_Fim()

    End Sub

End Class
