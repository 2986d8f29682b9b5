' Exports accounts receivable for one company and a branch selection into a pipe-delimited text
' file. Contas_a_Receber first stages the user's rows in a temporary table: open titles due in the
' chosen range, plus one summed advance row per customer. It then reads them back ordered by
' customer and writes one line per installment and a subtotal line per customer, ending with a
' grand-total line. The staging rows are keyed by Codigo_Usuario, so the DELETE must run before
' both INSERTs or rows from earlier runs would mix in. The form's progress bar, status bar and
' TreeView report progress and results.
Imports ADODB

Partial Class frm_Exportar_Inventario
    Inherits Form

    ''' <summary>
    ''' Reads the period from txt_DtInicial/txt_DtFinal, the branch from txt_Filial and the company
    ''' from txt_Empresa. CDate and CLng throw on text that does not parse, so bad input lands in
    ''' the Catch before any SQL runs, but after the output file has been created.
    ''' </summary>
    Sub Contas_a_Receber()

        Dim Arquivo As System.IO.StreamWriter
        ' Declared outside the Try so the Catch block can close it; it is also the same object
        ' read through FinancAR_Clientes.
        Dim FinancAR_Vencidos_Filial As Recordset = Nothing

        Try
            Call Loading_Inicia()
            ' Start time for the elapsed-seconds figure shown in the TreeView.
            Static d1 As Date
            d1 = Now()

            Dim FinancAR_Vencidos As Recordset
            Dim FinancAR_Clientes As Recordset

            Static Dt_Final_da_Busca As Date = Nothing
            Dim Tempo As TimeSpan = New TimeSpan
            Dim VH() As String

            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            Dim x_Qtdade_Parcelas_Cliente As Decimal = 0
            Dim x_Vl_Total_Receberimento_Cliente As Decimal = 0
            Dim x_Saldo_Total_Cliente As Decimal = 0

            Dim x_Qtdade_Parcelas As Decimal = 0
            Dim x_Vl_Total_Receberimento As Decimal = 0
            Dim x_Vl_Total_Saldo As Decimal = 0

            Dim DATA_DO_DIA As Date = Date.Now
            Dim Data_de_vencimeno As Date = Nothing

            Dim Str_Data As String = Busca_DataHora_Servidor(1)

            ' Replaces the server value with the local clock for the file name. The date is turned
            ' into text in the current culture, "/" becomes "_" and the first 11 characters are
            ' kept, so with a day/month/year pattern this is the date with underscores plus a
            ' trailing space.
            Str_Data = Replace(DATA_DO_DIA, "/", "_").Substring(0, 11)


            Dim x_Arquivo_Gerado As String = String.Empty
            Dim where As String = String.Empty
            Dim where_Filiais As String = String.Empty
            Dim tmp As String = String.Empty
            Dim tmp_Filial As String = String.Empty
            Dim Registro As String = String.Empty

            Dim Codigo_Clientes As Integer = 0

            ' An existing file with the same name is deleted and replaced, never appended to.
            x_Arquivo_Gerado = Ds_Caminho_Padrao & "Contas_a_Receber__" & Variaveis.Dt_Inicial & "--" & Variaveis.Dt_Final & "___" & Str_Data & ".txt"

            If System.IO.File.Exists(x_Arquivo_Gerado) = True Then

                System.IO.File.Delete(x_Arquivo_Gerado)

            End If

            Arquivo = System.IO.File.CreateText(x_Arquivo_Gerado)

            ' Reloads the server date/time; the advance rows below use it as both emission and due
            ' date.
            Str_Data = Busca_DataHora_Servidor(1)

            ' Titles must have a positive launch code, must not be returned or grouped into a
            ' boleto, and must fall due inside the inclusive date range.
            where = "(CD_LANCAMENTO > 0) AND (X_DEVOLVIDO = 0) AND X_BOLETO_AGRUPADO = 0 AND " & _
                    "(DT_VENCIMENTO BETWEEN " & _
                    "CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " & _
                    "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            where_Filiais = "(CD_LANCAMENTO > 0) AND X_BOLETO_AGRUPADO = 0 AND" & _
                            "(DT_VENCIMENTO BETWEEN " & _
                            "CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " & _
                            "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' With no branch typed, Traz_Todas_Filiais fills tmp_Filial with a ";"-separated list,
            ' and the Replace turns "1;4;7" into "(CD_FILIAL = 1 OR CD_FILIAL = 4 OR CD_FILIAL =
            ' 7)".
            If Trim(txt_Filial.Text) = "" Then

                Call Traz_Todas_Filiais(tmp_Filial)

                where = where & " AND (CD_FILIAL = " & Replace(tmp_Filial, ";", " OR CD_FILIAL = ") & ")"
                where_Filiais = where_Filiais & " AND (CD_FILIAL = " & Replace(tmp_Filial, ";", " OR CD_FILIAL = ") & ")"

            Else

                ' The CLng round trip rejects non-numeric text and normalises input such as "007"
                ' to "7".
                tmp_Filial = CStr(CLng(txt_Filial.Text))

                where = where & " AND (CD_FILIAL = " & tmp_Filial & ")"
                where_Filiais = where_Filiais & " AND (CD_FILIAL = " & tmp_Filial & ")"


            End If

            where = where & " AND (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ")"
            where_Filiais = where_Filiais & " AND (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ")"

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' Only this user's staging rows are cleared, so other users' exports in the same table
            ' are left alone.
            CnBanco.Execute("DELETE FROM DBO.TMP_FINANCEIRO_CONTAS_ARECEBER WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados do Contas a Receber."
            Application.DoEvents()

            ' Copies every matching title into the staging table with origin 'CR'.
            CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_ARECEBER" & _
                            "(CD_USUARIO, " & _
                            "         CD_LANCAMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, CD_CARTEIRA, CD_CARTEIRA_PARCELA, DS_CARTEIRA_PARCELA, CD_FORMA_PAGTO, " & _
                            "    CD_CLIENTE, CD_VENDEDOR, CD_REGIAO, DT_EMISSAO, DT_VENCIMENTO, DS_REFERENTE, " & _
                            " DS_ORIGEM, NR_DOCUMENTO, NR_PARCELAS, VL_PARCELA, VL_RECEBIMENTO, VL_SALDO, NR_NOSSO_NUMERO, CD_CONVENIO, " & _
                            "X_DESCONTADO, X_ENDOSSO, X_SEM_LUCRO, X_CARTORIO, X_PROTESTADO, X_SPC, X_SERASA, X_SUSTADO, X_PRIMEIRA_CARTA, " & _
                            "X_SEGUNDA_CARTA, X_LIQUIDACAO_DESCONTO, DT_ATUALIZOU_SITUACAO, CD_CONVENIO_LANCAMENTO, CD_IMPRESSORA, " & _
                            "CD_LANCAMENTO_AGRUPADO) " & _
                            "SELECT " & _
                            vbTab & "                      " & vbTab & vbTab & "    " & Codigo_Usuario & " , CD_LANCAMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, CD_CARTEIRA, CD_CARTEIRA_PARCELA, DS_CARTEIRA_PARCELA, CD_FORMA_PAGAMENTO, " & _
                            "CD_CLIENTE, CD_VENDEDOR, CD_REGIAO, DT_EMISSAO, DT_VENCIMENTO, DS_REFERENTE, " & _
                            "'CR',       NR_DOCUMENTO, NR_PARCELAS, VL_PARCELA, VL_RECEBIMENTO, VL_SALDO, NR_NOSSO_NUMERO, CD_CONVENIO, " & _
                            "X_DESCONTADO, X_ENDOSSO, X_SEM_LUCRO, X_CARTORIO, X_PROTESTADO, X_SPC, X_SERASA, X_SUSTADO, X_PRIMEIRA_CARTA, " & _
                            "X_SEGUNDA_CARTA, X_LIQUIDACAO_DESCONTO, DT_ATUALIZOU_SITUACAO, CD_CONVENIO_LANCAMENTO, CD_IMPRESSORA, " & _
                            "CD_LANCAMENTO_AGRUPADO " & _
                            "FROM DBO.SRE_FINANCEIRO_TITULOS_ARECEBER " & _
                            "WHERE " & _
                            "(" & where & ")")

            ' Advances are filtered by branch and company. The due-date range built above does
            ' not apply to them.
            where = "(CD_ID > 0) AND (X_ADTO_CLIENTE = 1) AND (CD_FILIAL = " & Replace(tmp_Filial, ";", " OR CD_FILIAL = ") & ") AND (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ")"

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados de Adiantamentos."
            Application.DoEvents()

            ' Adds one row per company, branch and customer with origin 'ADT'. VL_SALDO is the
            ' negated net movement, so entries of 500 and exits of 200 give -300, which lowers
            ' that customer's balance. Of the value columns, only VL_SALDO is filled here.
            CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_ARECEBER" & _
                            "(CD_USUARIO, " & _
                            "         CD_LANCAMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, CD_CLIENTE,  DT_EMISSAO,                                                              DT_VENCIMENTO,                                                            DS_REFERENTE,              DS_ORIGEM,  NR_DOCUMENTO, NR_PARCELAS, VL_SALDO) " & _
                            "SELECT " & _
                            vbTab & "                      " & vbTab & vbTab & "    " & Codigo_Usuario & " , 0,             1,          CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CONVERT(DATETIME, '" & Format(CDate(Str_Data), "yyyy-MM-dd") & "', 102), CONVERT(DATETIME, '" & Format(CDate(Str_Data), "yyyy-MM-dd") & "', 102), 'Adiantamento de Cliente', 'ADT',      '0',           1,           SUM(VL_ENTRADA - VL_SAIDA) * -1 " & _
                            "FROM DBO.SRE_REL_ENTIDADES_ADIANTAMENTOS " & _
                            "WHERE " & _
                            "(" & where & ") " & _
                            "GROUP BY CD_EMPRESA, CD_FILIAL, CD_ENTIDADE")


            FinancAR_Vencidos = New Recordset
            With FinancAR_Vencidos
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            FinancAR_Vencidos_Filial = New Recordset
            With FinancAR_Vencidos_Filial
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' This legend of record types 1, 2, 3 and 9 is written at the top of the file, even
            ' when no data is found.
            Registro = "|0|1|CODIGO_DA_ENTIDADE|NOME_ENTIDADE|"
            Registro &= vbNewLine & "|0|2|FILIAL|CD LANCAMENTO|NR DOCUMENTO|NUMERO_PARCELA|REFERENTE|DATA_EMISSAO|DIAS ATRASADOS|DATA_VENCIMENTO|VALOR_PARCELA|VALOR_RECEBIMENTO|VALOR_SALDO|"
            Registro &= vbNewLine & "|0|3|TOTAL_PARCELAS_ENTIDADE|TOTAL_RECEBIMENTO_ENTIDADE|SALDO_TOTAL_ENTIDADE|"
            Registro &= vbNewLine & "|0|9|VALOR_MONTANTE_TODAS_PARCELAS|VALOR_MONTANTE_TODOS_RECEBIMENTOS|SALDO_FINAL|"

            Arquivo.WriteLine(Registro & vbNewLine)

            ' Both variables now point to the same Recordset, so closing FinancAR_Vencidos_Filial
            ' also closes the cursor read through FinancAR_Clientes.
            FinancAR_Clientes = FinancAR_Vencidos_Filial

            ' Ordering by name and then code keeps each customer's rows next to each other, and
            ' the inner grouping loop depends on that.
            tmp = "SELECT * FROM SRE_TMP_FINANCEIRO_CONTAS_ARECEBER " & _
                  "WHERE CD_USUARIO = " & Codigo_Usuario & " " & _
                  "ORDER BY DS_CLIENTE, CD_CLIENTE"

            With FinancAR_Clientes

                ' A client-side cursor gives a real RecordCount, which sizes the progress bar.
                .Open(tmp, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                If .RecordCount > 0 Then

                    Progress_Bar.Maximum = .RecordCount

                    Registro = "|0|1|NUMERO_CONTA_CORRENTE|DESCRICAO_CONTA_CORRENTE|"
                    Registro &= vbNewLine & "|0|2|SALDO_INICIAL_DO_DIA|"
                    Registro &= vbNewLine & "|0|3|CODIGO_FILIAL|CODIGO_CONTA_CONTABIL|ORIGEM|CD_LANCAMENTO|DATA_MOVIMENTO|HISTORICO_CONTABIL|"
                    Registro &= vbNewLine & "|0|4|MOVIMENTO_DO_DIA|"
                    Registro &= vbNewLine & "|0|5|SALDO_TOTAL_NO_FIM_DO_DIA|"
                    Registro &= vbNewLine & "|0|9|SALDO_FINAL_CONTA_CORRENTE|"

                    Arquivo.WriteLine(Registro)

                Else

                    ' With no rows, the file keeps only the first legend. Exit Sub skips the
                    ' Loading_Fim after the Try, so it is called here.
                    .Close()

                    Arquivo.Close()
                    Call Loading_Fim()
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")
                    Exit Sub

                End If

                .MoveFirst()

                Do While Not .EOF

                    ' Type-1 record: customer code and name, opening that customer's group.
                    Registro = "|1|" & _
                               FinancAR_Clientes.Fields("CD_CLIENTE").Value & "|" & _
                               FinancAR_Clientes.Fields("DS_CLIENTE").Value & "|"

                    Arquivo.WriteLine(Registro)

                    Codigo_Clientes = FinancAR_Clientes.Fields("CD_CLIENTE").Value
                    x_Qtdade_Parcelas_Cliente = 0
                    x_Vl_Total_Receberimento_Cliente = 0
                    x_Saldo_Total_Cliente = 0

                    ' The first pass always runs because Codigo_Clientes was just read from the
                    ' current row. The loop stops at the first row of the next customer, which the
                    ' outer loop then picks up as a new header.
                    Do Until FinancAR_Clientes.Fields("CD_CLIENTE").Value <> Codigo_Clientes

                        Progress_Bar.Value += 1

                        Registro = "|2|"
                        Registro &= FinancAR_Clientes.Fields("CD_FILIAL").Value
                        Registro &= "|"

                        Registro &= FinancAR_Clientes.Fields("CD_LANCAMENTO").Value
                        Registro &= "|"

                        Registro &= FinancAR_Clientes.Fields("NR_DOCUMENTO").Value
                        Registro &= "|"

                        ' Installment number over installment count, e.g. parcel 2 of 5 gives
                        ' "2/5".
                        tmp = (FinancAR_Clientes.Fields("NR_PARCELA").Value).ToString() & "/" & (FinancAR_Clientes.Fields("NR_PARCELAS").Value).ToString()
                        Registro &= tmp
                        Registro &= "|"

                        Registro &= FinancAR_Clientes.Fields("DS_REFERENTE").Value
                        Registro &= "|"

                        ' Keeps the first 11 characters of the culture-formatted date/time text.
                        Registro &= (FinancAR_Clientes.Fields("DT_EMISSAO").Value).ToString().Substring(0, 11)
                        Registro &= "|"

                        Data_de_vencimeno = FinancAR_Clientes.Fields("DT_VENCIMENTO").Value

                        ' Days overdue is left empty when the title is not yet due. DATA_DO_DIA
                        ' includes the time of day, so a due date of midnight today still counts
                        ' as past.
                        If DATA_DO_DIA > Data_de_vencimeno Then

                            ' TimeSpan text is "d.hh:mm:ss.fffffff" once at least a day has
                            ' elapsed, so 12 days and 3 hours split on "." gives "12". Under one
                            ' day it is "hh:mm:ss.fffffff", and VH(0) becomes "03:00:00".
                            tmp = (DATA_DO_DIA - Data_de_vencimeno).ToString
                            VH = Split(tmp, ".")


                            ' A first piece longer than three characters, whether a time of day or
                            ' a count of 1000 days or more, is written as "0".
                            If VH(0).ToString.Length > 3 Then
                                Registro &= "0"
                            Else
                                Registro &= VH(0)
                            End If

                        End If

                        Registro &= "|"

                        Registro &= (FinancAR_Clientes.Fields("DT_VENCIMENTO").Value).ToString().Substring(0, 11)
                        Registro &= "|"

                        Registro &= FinancAR_Clientes.Fields("VL_PARCELA").Value
                        Registro &= "|"

                        Registro &= FinancAR_Clientes.Fields("VL_RECEBIMENTO").Value
                        Registro &= "|"

                        Registro &= FinancAR_Clientes.Fields("VL_SALDO").Value
                        Registro &= "|"

                        ' The customer totals sum VL_PARCELA and VL_RECEBIMENTO amounts, treating
                        ' DBNull as zero, since the advance rows leave those columns unset.
                        ' VL_SALDO is added as read.
                        x_Qtdade_Parcelas_Cliente += If(IsDBNull(FinancAR_Clientes.Fields("VL_PARCELA").Value), 0D, CDec(FinancAR_Clientes.Fields("VL_PARCELA").Value))
                        x_Vl_Total_Receberimento_Cliente += If(IsDBNull(FinancAR_Clientes.Fields("VL_RECEBIMENTO").Value), 0D, CDec(FinancAR_Clientes.Fields("VL_RECEBIMENTO").Value))
                        x_Saldo_Total_Cliente += FinancAR_Clientes.Fields("VL_SALDO").Value

                        Arquivo.WriteLine(Registro)

                        Registro = String.Empty

                        Codigo_Clientes = FinancAR_Clientes.Fields("CD_CLIENTE").Value

                        ' Leaving at EOF matters: reading Fields on the next loop test would fail
                        ' with no current row. The outer While then ends too.
                        .MoveNext()

                        If .EOF Then
                            Exit Do

                        End If

                    Loop

                    ' Type-3 subtotal for the customer just finished, which is then added into the
                    ' grand totals.
                    Registro = "|3|" & x_Qtdade_Parcelas_Cliente & "|" & x_Vl_Total_Receberimento_Cliente & "|" & x_Saldo_Total_Cliente & "|"
                    Arquivo.WriteLine(Registro)

                    Registro = String.Empty

                    x_Qtdade_Parcelas = x_Qtdade_Parcelas + x_Qtdade_Parcelas_Cliente
                    x_Vl_Total_Receberimento = x_Vl_Total_Receberimento + x_Vl_Total_Receberimento_Cliente
                    x_Vl_Total_Saldo = x_Vl_Total_Saldo + x_Saldo_Total_Cliente

                Loop

            End With

            ' Type-9 grand totals across all customers.
            Registro = "|9|" & x_Qtdade_Parcelas & "|" & x_Vl_Total_Receberimento & "|" & x_Vl_Total_Saldo & ""

            Arquivo.WriteLine(Registro)

            Registro = String.Empty

            Dt_Final_da_Busca = Now()

            Tempo = Dt_Final_da_Busca.Subtract(d1)

            ' Closes the shared cursor, which is FinancAR_Clientes as well.
            FinancAR_Vencidos_Filial.Close()

            FinancAR_Clientes = Nothing

            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & x_Arquivo_Gerado & "")
            TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            ' Shows the grand balance, with the advance rows' negative balances already
            ' subtracted.
            TreeView.Nodes.Add("Balanço Saldo Final: R$ " & x_Vl_Total_Saldo & "")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' The StreamWriter buffers its output, so the file is complete on disk only after this
            ' Close, which comes after the success message and the TreeView lines.
            Arquivo.Close()

        Catch ex As Exception

            ' Cleanup on error: a State of 1 is an open recordset, and closing one that is not
            ' open would raise another error.
            If Arquivo IsNot Nothing Then Arquivo.Close()
            If FinancAR_Vencidos_Filial IsNot Nothing AndAlso FinancAR_Vencidos_Filial.State = 1 Then FinancAR_Vencidos_Filial.Close()
            Call Loading_Fim()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

        ' Runs after success and after the Catch block, so on error Loading_Fim is called twice.
        ' The empty-result exit does not reach this line.
        Call Loading_Fim()

    End Sub

End Class
