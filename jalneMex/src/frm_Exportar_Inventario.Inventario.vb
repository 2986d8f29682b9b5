' Builds a pipe-delimited inventory text file for one company and branch, with stock and average
' cost taken as of the date typed in txt_DtInicial. Inventario first rebuilds the current user's
' rows in DBO.TMP_INVENTARIO with one INSERT...SELECT. It then reads back the rows with a positive
' stock position, ordered by material description, and writes header, detail and trailer lines.
' Finally it reports the file path, the elapsed time, the row count and the total value in the
' TreeView. The progress bar's maximum is the row count, and its final value is reused as the
' number of generated records.
Imports System.IO

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Start and end timestamps of the run; their difference is shown as the elapsed time in the
    ''' TreeView.
    ''' </summary>
    Private Dt_Inicial_Ok As DateTime
    Private Dt_Final_Ok As DateTime
    Private Dt_Inicio_Geracao As DateTime
    Private Dt_Fim_Geracao As DateTime
    Private Dt_Referencia As DateTime


    ''' <summary>
    ''' Generates the inventory file in one pass: fill the temporary table, query it, write the
    ''' lines, show the summary. Any exception, including an invalid date in txt_DtInicial rejected
    ''' by CDate, ends in the Catch block.
    ''' </summary>
    Private Sub Inventario()

        ' Taken before any database work, so the elapsed time covers the table rebuild as well as
        ' the file writing.
        Dt_Inicial_Ok = Now
        Procedures.Loading_Inicia()

        ' The progress bar is reset to zero here; its maximum is set only once the record count is
        ' known.
        Progress_Bar.Maximum = 0
        Progress_Bar.Minimum = 0
        Progress_Bar.Value = 0

        Try

            Dim Tempo As TimeSpan
            Dim Ds_Sql As String = String.Empty

            ' Rows in the temporary table are keyed by the user code, so this user's previous run
            ' must be removed first or the insert below would duplicate every material.
            CnBanco.Execute("DELETE FROM DBO.TMP_INVENTARIO WHERE CD_USUARIO = " & Codigo_Usuario)

            ' Stock position is the NR_SALDO of the kardex entry with the highest CD_CONTADOR
            ' dated on or before the reference date, or 0 if there is none. Cost position first
            ' looks up the same kind of latest cost for branch Codigo_Filial. If that yields 0 or
            ' nothing, it falls back to the material's own branch; for example, a cost of 0 there
            ' and 12.5 in the own branch gives 12.5. Company and branch filters come through Val
            ' and CLng, so non-numeric text filters on 0.
            CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO " &
                "(CD_USUARIO, " &
                "        CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, CD_ENTIDADE_PROPRIEDADE, " &
                "NR_ESTOQUE_ATUAL, " &
                "      VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" &
                "SELECT " &
                "                    " & Codigo_Usuario & ", " &
                "CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, CD_ENTIDADE_PROPRIEDADE, " &
                "NR_ESTOQUE_DISPONIVEL, " &
                " VL_CUSTO_MEDIO, " &
                " ISNULL((SELECT TOP 1 NR_SALDO       FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE   WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0), " &
                " CASE WHEN ISNULL(( SELECT TOP 1 VL_CUSTO_MEDIO FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO      WHERE (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = " & Codigo_Filial & ") AND    (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0) = 0  " &
                " THEN " &
                " ISNULL(( SELECT TOP 1 VL_CUSTO_MEDIO FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO       WHERE (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND  (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0) " &
                " ELSE " &
                " ISNULL(( SELECT TOP 1 VL_CUSTO_MEDIO FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO      WHERE (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = " & Codigo_Filial & ") AND  (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0) " &
                " END " &
                " FROM DBO.SEL_MATERIAIS_ESTOQUE " &
                "WHERE (CD_MATERIAL > 0) " &
                        "AND (X_EXIBIR_RELATORIO_INVENTARIO = 1) " &
                        "AND (CD_EMPRESA = " & CLng(Val(txt_Empresa.Text)) & ") " &
                        "AND (CD_FILIAL = " & CLng(Val(txt_Filial.Text)) & ")")

            ' A client-side cursor lets RecordCount report the real number of rows before
            ' iteration, which the progress bar maximum and the empty check depend on.
            Dim Obj_Recordset As New ADODB.Recordset
            Obj_Recordset.ActiveConnection = CnBanco
            Obj_Recordset.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Dim Str_Linha As String
            Dim Decimal_Custo_Total As Decimal
            Dim Decimal_Estoque_Total As Decimal

            Str_Linha = ""
            Decimal_Custo_Total = 0
            Decimal_Estoque_Total = 0


            'ABRE O ARQUIVO TEXTO PARA GRAVAÇÃO
            Nr_Contador = 0
            With Obj_Recordset
                ' A state of 1 means the recordset is open, so it is closed before being reopened
                ' with the new query.
                If .State = 1 Then .Close()
                ' Materials with zero or negative stock at the reference date are left out of the
                ' file, although they remain in the temporary table.
                Ds_Sql = "SELECT * FROM DBO.TMP_INVENTARIO WHERE CD_USUARIO = " & Codigo_Usuario & " AND NR_ESTOQUE_POSICAO > 0 ORDER BY DS_MATERIAL"


                Abrir_RecordSet(Obj_Recordset, Ds_Sql)


                Ds_Sql = String.Empty
                ' One step per detail line written.
                Progress_Bar.Maximum = .RecordCount

                'BUSCA A DATA E HORA DO SERVIDOR
                Dim Str_DtHr_Servidor As String
                Str_DtHr_Servidor = Busca_DataHora_Servidor(1)
                ' Slashes cannot appear in a Windows file name, so the date separators of the
                ' server timestamp are replaced before it is embedded in the path.
                Str_DtHr_Servidor = Replace(Str_DtHr_Servidor, "/", "_")
                Dim Caminho_Arq_Inventario As String = String.Empty

                ' The file goes into Ds_Caminho_Padrao. The server timestamp in the name gives
                ' each run its own file.
                Caminho_Arq_Inventario = Ds_Caminho_Padrao & "Inventario" & txt_Produto.Text & "__" & Dt_Inicial & "--" & Dt_Final & "___" & Str_DtHr_Servidor & ".txt"


                'IMPRIME O ARQUIVO
                Dim arq As StreamWriter = File.CreateText(Caminho_Arq_Inventario)

                ' The file was already created above, so the empty branch must close and delete it
                ' instead of leaving an empty file behind.
                If .RecordCount > 0 Then
                    .MoveFirst()


                    ' Record type 0 marks header lines: a title with the reference date, subtype 1
                    ' listing the detail columns, and subtype 9 describing the trailer total.
                    Str_Linha = "|0|Relatório de Produtos (Custo Médio). Dados Referentes à Data: " & txt_DtInicial.Text
                    Str_Linha = Str_Linha & vbNewLine & "|0|1|CODIGO_USUARIO|CODIGO_EMPRESA|CODIGO_MATERIAL|CODIGO_FILIAL|CODIGO_MARCA|DS_MARCA|DS_MATERIAL|DS_UNIDADE|DS_EMPRESA|CD_GRUPO|DS_GRUPO|CD_SUBGRUPO|DS_SUBGRUPO|NR_CNPJ_EMPRESA|NR_IE_EMPRESA|DS_FILIAL|NR_CNPJ_FILIAL|NR_IE_FILIAL|VL_CUSTO_MEDIO|NR_ESTOQUE_POSICAO|VL_CUSTO_MEDIO_POSICAO|CUSTO_TOTAL"
                    Str_Linha = Str_Linha & vbNewLine & "|0|9|VALOR_TOTAL (NR_ESTOQUE_POSICAO * CUSTO_MEDIO)"
                    Str_Linha = Str_Linha & vbNewLine
                    Do While Not .EOF
                        ' Each detail line starts with record type 1, and its fields follow the
                        ' order of the column header exactly, ending with the line total and a
                        ' closing pipe.
                        Str_Linha = Str_Linha & "|1|"
                        Str_Linha = Str_Linha & .Fields("CD_USUARIO").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("CD_EMPRESA").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("CD_MATERIAL").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("CD_FILIAL").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("CD_MARCA").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("DS_MARCA").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("DS_MATERIAL").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("DS_UNIDADE").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("DS_EMPRESA").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("CD_GRUPO").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("DS_GRUPO").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("CD_SUBGRUPO").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("DS_SUBGRUPO").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("NR_CNPJ_EMPRESA").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("NR_IE_EMPRESA").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("DS_FILIAL").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("NR_CNPJ_FILIAL").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("NR_IE_FILIAL").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("VL_CUSTO_MEDIO").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("NR_ESTOQUE_POSICAO").Value
                        Str_Linha = Str_Linha & "|"
                        Str_Linha = Str_Linha & .Fields("VL_CUSTO_MEDIO_POSICAO").Value
                        Str_Linha = Str_Linha & "|"
                        ' The line total is the position cost times the position stock; for
                        ' example, 12.5 × 4 gives 50.
                        Str_Linha = Str_Linha & .Fields("VL_CUSTO_MEDIO_POSICAO").Value * .Fields("NR_ESTOQUE_POSICAO").Value
                        Str_Linha = Str_Linha & "|"

                        ' Running totals for the trailer. For example, rows of 4 units at 12.5 and
                        ' 2 units at 3 accumulate a stock of 6 and a cost of 56.
                        Decimal_Custo_Total = Decimal_Custo_Total + (.Fields("VL_CUSTO_MEDIO_POSICAO").Value * .Fields("NR_ESTOQUE_POSICAO").Value)
                        Decimal_Estoque_Total = Decimal_Estoque_Total + .Fields("NR_ESTOQUE_POSICAO").Value


                        ' After the loop this value equals the number of detail lines, which is
                        ' why it is reported as the record count below.
                        Progress_Bar.Value += 1
                        arq.WriteLine(Str_Linha)
                        ' Each row is built from an empty string, so the header text is written
                        ' only once, with the first row.
                        Str_Linha = String.Empty

                        .MoveNext()
                    Loop

                    ' Trailer line with type 9, an empty field, total stock and total cost; the
                    ' example above gives |9||6|56|.
                    Str_Linha = "|9||" & Decimal_Estoque_Total & "|" & Decimal_Custo_Total & "|"
                    arq.WriteLine(Str_Linha)

                    'PREENCHE AS VARIÁVEIS PARA GRAVAÇÃO DO LOG
                    Dt_Final_Ok = Now
                    Tempo = Dt_Final_Ok.Subtract(Dt_Inicial_Ok)

                    MsgBox("Processo Concluído Com Sucesso.", vbInformation, "Mivorio Empresarial")

                    TreeView.Nodes.Add("Informações da Geração do Inventário")
                    TreeView.Nodes.Add("Arquivo Gerado: " & Caminho_Arq_Inventario & "")
                    ' TotalSeconds is formatted with six decimals, for example 2.345678 segundos.
                    TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
                    TreeView.Nodes.Add("Número de Registros Gerados: " & Progress_Bar.Value & "")
                    TreeView.Nodes.Add("Operação Concluída com Sucesso.")
                    TreeView.Nodes.Add("Valor Total Produtos: " & Decimal_Custo_Total)
                    TreeView.Nodes.Add("")

                    'FECHA E SALVA O ARQUIVO
                    arq.Close()
                    ' Both the writer and the recordset are closed only in this branch or the
                    ' empty one; an exception inside the loop skips these calls.
                    Obj_Recordset.Close()

                    'RESETA A VARIÁVEL DE TESTE DE HORA
                    Dt_Inicial_Ok = Nothing


                Else
                    ' The writer must be closed before File.Delete, because an open handle on the
                    ' file would make the delete fail.
                    arq.Close()
                    Obj_Recordset.Close()

                    MsgBox("Nenhum Registro Encontrado Nesse Período.", vbInformation, "Mivorio Emprersarial")

                    File.Delete(Caminho_Arq_Inventario)
                    ' Called here because Exit Sub skips the Loading_Fim call after the With
                    ' block.
                    Procedures.Loading_Fim()
                    Exit Sub
                End If
            End With

            'SE CHEGOU AQUI O PROGRAMA TERMINOU COM SUCESSO OU NÃO

            Procedures.Loading_Fim()

        Catch ex As Exception
            ' The message includes the current method's name, and Trata_Erros receives the form
            ' name as well.
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub


End Class
