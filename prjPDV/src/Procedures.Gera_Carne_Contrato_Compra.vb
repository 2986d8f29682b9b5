' Prints an installment booklet and a credit purchase contract for a sale on the configured
' receipt printer. It reads the booklet view either by the given launch code or by the PDV number
' shown on the main form. For each flagged row the operator confirms, it loads the installments
' and the sold items and builds a set of fixed-width text blocks. It writes a barcode number onto
' each open installment in the database, then sends the blocks to the driver that
' Codigo_Modelo_Impressora selects, split into two management reports. Module state read or
' written here includes gerouCarne, Codigo_Filial, iRetorno, iRetorno_FiscNet, frm_Chamou and
' Ds_Formula_Relatorio, and a single document registration on the main form follows when any
' booklet was built.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Drawing.Printing
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.DBO

Partial Module Procedures

    ''' <summary>
    ''' Cod_Lancamento is optional and passed ByVal. When it is empty or not numeric, the lookup
    ''' falls back to the PDV number in frm_Principal.st_PDV. The parameter is later overwritten
    ''' with the row's own CD_LANCAMENTO, and that value does not reach the caller.
    ''' </summary>
    Public Sub Gera_Carne_Contrato_Compra(Optional ByVal Cod_Lancamento As String = "")
        ' Any exception raised inside lands in the single Catch at the end, including conversion
        ' errors from null or non-numeric fields and driver exceptions. That path skips the
        ' recordset cleanup, the document registration and the reset of the status labels.
        Try

            ' Sale and customer fields are declared once for the whole method. When several rows
            ' are confirmed in one run, each confirmation overwrites them before its own blocks
            ' are built.
            Dim Cnpj_Cliente As String = ""
            Dim Cupom_Fiscal As String = ""
            Dim Cod_Cliente As String = ""
            Dim Ds_Cliente As String = ""
            Dim Cod_Vendedor As String = ""
            Dim Cod_Entidade As String = ""
            Dim Ds_Entidade As String = ""
            Dim Ds_Vendedor As String = ""
            Dim Ds_Cidade_Cliente As String = ""
            Dim Ds_Estado_Cliente As String = ""
            Dim Ds_Endereco As String = ""
            Dim Ds_Cep_Cliente As String = ""
            ' Vl_Total holds the title value as text and goes through CDbl when printed, with no
            ' format string. In a comma-decimal culture "150,50" therefore prints as 150,5,
            ' because the trailing zero is not kept.
            Dim Vl_Total As String = "0"
            Dim Ds_Forma_Pagamento_ECF As String = ""
            Dim Cd_Pdv As String = ""
            Dim Dt_Pdv As String = ""

            ' This progress message stays on the status bar until the normal end of the method
            ' resets it.
            frm_Principal.st_Status.Text = "AGUARDE... PESQUISANDO DADOS DO LANÇAMENTO [CARNÊ]."

            ' Rst_Principal holds the booklet rows, Rst_Vcto the installments of the current row
            ' and Rst_Itens the sold items. Rst_Vcto and Rst_Itens are reused across rows of the
            ' outer loop, which is why each is closed or replaced before reuse.
            Dim Rst_Principal As New ADODB.Recordset
            Dim Rst_Vcto As New ADODB.Recordset
            Dim Rst_Itens As New ADODB.Recordset

            ' The server date and time are fetched once before the loop. This value is printed as
            ' the emission date (EMISSAO) in the signature blocks, while the sale headers use the
            ' row's DT_LANCAMENTO.
            Dim Dt_Data As String = Busca_DataHora_Servidor(4)
            ' Vencimento_Ats, Valor_Ats and prestacao are scratch values shared by both
            ' installment loops, and each loop iteration assigns them before use.
            Dim Vencimento_Ats As String = String.Empty
            Dim Valor_Ats As String = String.Empty
            Dim prestacao As String = String.Empty
            ' The *_Cru blocks, Rodape_Cont and the two slip blocks form the first report.
            ' Itens_Assinatura and the Pre_* and *_Cont blocks form the contract report. Where
            ' RodapeAssinaturaCONT goes depends on the printer branch. All of these are reset
            ' before each confirmed row.
            Dim Cabecalho_Cru As String = String.Empty
            Dim Itens_Cru As String = String.Empty
            Dim Pre_Cabecalho As String = String.Empty
            Dim Pre_Itens As String = String.Empty
            Dim Rodape_Pre As String = String.Empty
            Dim Cabecalho_Cont As String = String.Empty
            Dim Itens_Cont As String = String.Empty
            Dim Dados_Cont As String = String.Empty
            Dim Rodape_Cont As String = String.Empty
            Dim Itens_Assinatura As String = String.Empty
            Dim RodapeAssinaturaCRU As String = String.Empty
            Dim RodapeAssinaturaPRE As String = String.Empty
            Dim RodapeAssinaturaCONT As String = String.Empty
            ' ContPar carries the barcode digits. It is assigned only for unpaid installments and
            ' is not cleared between rows, so the printed barcode uses the last value it received.
            Dim ContPar As String = String.Empty
            ' Imprimiu_Carne turns True as soon as a confirmed row has installments, before any
            ' printing. It drives the single document registration after the loop.
            Dim Imprimiu_Carne As Boolean = False

            Rst_Principal.ActiveConnection = ConexaoBd.CnBanco
            ' Client-side cursors make ADO fetch the whole result. RecordCount then gives the real
            ' row count that the > 0 tests below rely on, whereas a server-side cursor may report
            ' -1.
            Rst_Principal.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Vcto.ActiveConnection = ConexaoBd.CnBanco
            ' Rst_Vcto gets the same connection and client cursor, so its RecordCount is exact
            ' both for the > 0 test and for the total printed as the "n/total" slip suffix.
            Rst_Vcto.CursorLocation = CursorLocationEnum.adUseClient

            ' The filter depends on whether Cod_Lancamento is numeric, and the PDV number on the
            ' status bar takes over only when it is not. When neither is numeric, sSQL stays empty
            ' and the method just closes its recordsets and resets the status. Either value is
            ' concatenated into the SQL text as it stands.
            Dim sSQL As String = ""
            With Rst_Principal
                If IsNumeric(Cod_Lancamento) = True Then
                    'Busca Pelo Número do Carnê.
                    sSQL = "SELECT CD_PDV, CD_LANCAMENTO, CD_ENTIDADE_COMPRADORA, DS_ENTIDADE_COMPRADORA, CD_VENDEDOR, CD_FORMA_PAGAMENTO, NR_CPFCNPJ_CLIENTE, " +
                                "CD_CLIENTE, DS_CLIENTE, DS_VENDEDOR, " +
                                "DS_FORMA_PAGAMENTO_ECF, X_CARNE, NR_DOCUMENTO, NR_CEP_CLIENTE, " +
                                "DS_CIDADE_CLIENTE, VL_TITULO, DS_UF_CLIENTE, DS_ENDERECO_CLIENTE, DS_FORMA_PAGAMENTO, " +
                                "DT_LANCAMENTO FROM DBO.SEL_PDV_GERAR_CARNE WHERE CD_LANCAMENTO = " & Cod_Lancamento
                ElseIf IsNumeric(frm_Principal.st_PDV.Text) Then

                    'Busca Pelo ID do PDV.
                    sSQL = "SELECT CD_PDV, CD_LANCAMENTO, CD_ENTIDADE_COMPRADORA, DS_ENTIDADE_COMPRADORA, CD_VENDEDOR, CD_FORMA_PAGAMENTO," +
                        " NR_CPFCNPJ_CLIENTE, CD_CLIENTE, DS_CLIENTE, DS_VENDEDOR, " +
                        " DS_FORMA_PAGAMENTO_ECF, X_CARNE, NR_DOCUMENTO, NR_CEP_CLIENTE, " +
                        "DS_CIDADE_CLIENTE, VL_TITULO, DS_UF_CLIENTE, DS_ENDERECO_CLIENTE, DS_FORMA_PAGAMENTO, " +
                        "DT_LANCAMENTO FROM DBO.SEL_PDV_GERAR_CARNE WHERE CD_PDV = " & frm_Principal.st_PDV.Text
                End If

                ' An empty sSQL means no lookup key was available, so the whole search, print and
                ' warning block is skipped.
                If Trim(sSQL) <> "" Then
                    ' The booklet view is opened on the client cursor configured above. The loop
                    ' below handles however many rows come back, each with its own prompt.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Principal, sSQL)
                    ' sSQL is cleared after each open and reused for the next query, so no earlier
                    ' statement is left in it.
                    sSQL = String.Empty


                    ' An empty result goes straight to the ElseIf below, which may warn the
                    ' operator.
                    If .RecordCount > 0 Then
                        ' The outer cursor stays on the current booklet row while the nested
                        ' queries use their own recordsets, so the field reads inside the loop
                        ' keep referring to this row.
                        Do While .EOF = False

                            ' Only rows whose X_CARNE flag is True get a booklet. Other rows are
                            ' passed over with no prompt.
                            If .Fields("X_CARNE").Value = True Then
                                ' The prompt shows the payment form and title value and offers
                                ' Yes, No and Cancel. Anything other than Yes, including Cancel,
                                ' skips this row and the loop moves on. On Yes the module-level
                                ' gerouCarne flag is set before any data is read, so it stays True
                                ' even if the row has no installments.
                                If MsgBox("Confirma Impressão Do Carnê?" & vbNewLine & vbNewLine &
                                          "Forma De Pagamento: " & .Fields("DS_FORMA_PAGAMENTO").Value & vbNewLine &
                                          "Valor: " & .Fields("VL_TITULO").Value, MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel,
                                          My.Application.Info.Title) = vbYes Then

                                    'Gerou o Carnê.
                                    gerouCarne = True

                                    'Obtém Dados Para Impressão.
                                    Cod_Lancamento = .Fields("CD_LANCAMENTO").Value
                                    ' Each field is read into a String, so a database null in any
                                    ' of them fails the conversion and ends the run in the outer
                                    ' Catch. Cod_Lancamento was replaced just above by the row's
                                    ' own code, which from here on drives the installment query,
                                    ' the barcode and the report formula.
                                    Cnpj_Cliente = .Fields("NR_CPFCNPJ_CLIENTE").Value

                                    Cod_Cliente = .Fields("CD_CLIENTE").Value
                                    Ds_Cliente = .Fields("DS_CLIENTE").Value
                                    Cod_Vendedor = .Fields("CD_VENDEDOR").Value
                                    Ds_Vendedor = .Fields("DS_VENDEDOR").Value

                                    Ds_Cidade_Cliente = .Fields("DS_CIDADE_CLIENTE").Value
                                    Ds_Estado_Cliente = .Fields("DS_UF_CLIENTE").Value
                                    Ds_Endereco = .Fields("DS_ENDERECO_CLIENTE").Value
                                    Ds_Cep_Cliente = .Fields("NR_CEP_CLIENTE").Value
                                    Vl_Total = .Fields("VL_TITULO").Value
                                    Cupom_Fiscal = .Fields("NR_DOCUMENTO").Value
                                    Ds_Forma_Pagamento_ECF = .Fields("DS_FORMA_PAGAMENTO").Value
                                    Cd_Pdv = .Fields("CD_PDV").Value
                                    ' Dt_Pdv keeps the sale date as text and is parsed with CDate
                                    ' only when the headers are built, so an unparsable value
                                    ' fails there rather than here.
                                    Dt_Pdv = .Fields("DT_LANCAMENTO").Value

                                    ' The buying entity is copied only when its code is numeric.
                                    ' This also passes over null codes, since IsNumeric is False
                                    ' for a database null. Otherwise both entity fields keep
                                    ' whatever an earlier row left in them.
                                    If IsNumeric(.Fields("CD_ENTIDADE_COMPRADORA").Value) Then
                                        Cod_Entidade = .Fields("CD_ENTIDADE_COMPRADORA").Value
                                        Ds_Entidade = .Fields("DS_ENTIDADE_COMPRADORA").Value

                                    End If

                                    ' Rst_Vcto is reused for every confirmed row, so it is closed
                                    ' first when still open (State 1) before this launch's
                                    ' installments are fetched.
                                    With Rst_Vcto
                                        'Fecha Rcs e Para Usar Novamente.
                                        If .State = 1 Then .Close()

                                        ' Every installment of the launch is loaded, paid or not.
                                        ' With no ORDER BY, rows arrive in whatever order the
                                        ' server returns. The first loop below numbers slips by
                                        ' that order and matches it against NR_PARCELA in its
                                        ' update.
                                        sSQL = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS" &
                                               " WHERE CD_LANCAMENTO = " & Cod_Lancamento
                                        ' The installments are opened through the same helper as
                                        ' the booklet rows. Because of the client cursor set at
                                        ' the top, the RecordCount used as the slip total is
                                        ' exact.
                                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Vcto, sSQL)
                                        sSQL = String.Empty

                                        ' A launch with no installments prints nothing for this
                                        ' row and leaves Imprimiu_Carne untouched.
                                        If .RecordCount > 0 Then

                                            ' Atraso is a 1-based running position over the
                                            ' installment rows and advances for paid and unpaid
                                            ' rows alike. It numbers the slips, forms the first
                                            ' digits of the barcode and selects the NR_PARCELA row
                                            ' to update. For example, with three rows the second
                                            ' row is slip 2/3 whether or not the first was paid.
                                            Dim Atraso As Long = 1
                                            Imprimiu_Carne = True
                                            ' Every block is cleared so that a second confirmed
                                            ' row in the same run starts from empty strings
                                            ' instead of appending to the previous booklet.
                                            Cabecalho_Cru = String.Empty : Itens_Cru = String.Empty : Pre_Cabecalho = String.Empty : Pre_Itens = String.Empty : Rodape_Pre = String.Empty
                                            Cabecalho_Cont = String.Empty : Itens_Cont = String.Empty : Dados_Cont = String.Empty : Rodape_Cont = String.Empty : Itens_Assinatura = String.Empty
                                            RodapeAssinaturaCRU = String.Empty : RodapeAssinaturaPRE = String.Empty : RodapeAssinaturaCONT = String.Empty
                                            ' The cursor is rewound before the blocks are built.
                                            ' The installment list is walked twice, once for the
                                            ' slips and once for the contract table, and each pass
                                            ' starts with its own MoveFirst.
                                            .MoveFirst()

                                            'Cabeçalho do Carnê Cru.
                                            Cabecalho_Cru = Cabecalho_Cru & "+----------------------------------------------+" & vbCrLf
                                            ' The booklet number is the branch code padded to 3
                                            ' digits, a space, then the launch code padded to 8.
                                            ' Codigo_Filial 2 and code 4567 give "002 00004567".
                                            ' The same pattern repeats in the contract header and
                                            ' on every CONTRATO line.
                                            Cabecalho_Cru = Cabecalho_Cru & "NUMERO.........: " & Format(Codigo_Filial, "000") & " " & Format(CDbl(Cod_Lancamento), "00000000") & vbCrLf
                                            ' CDate parses the stored sale date and prints it day
                                            ' first. A value that cannot be parsed throws into the
                                            ' outer Catch.
                                            Cabecalho_Cru = Cabecalho_Cru & "DATA VENDA.....: " & Format(CDate(Dt_Pdv), "dd/MM/yyyy") & vbCrLf
                                            ' The fiscal document number is padded to 10 digits
                                            ' through CDbl, so it must be numeric. For example,
                                            ' 123 prints as 0000000123.
                                            Cabecalho_Cru = Cabecalho_Cru & "CUPOM FISCAL...: " & Format(CDbl(Cupom_Fiscal), "0000000000") & vbCrLf
                                            ' Mid keeps the first 31 characters of the payment
                                            ' description. With the 17-character label, the line
                                            ' is at most 48 characters long.
                                            Cabecalho_Cru = Cabecalho_Cru & "CONDICAO PAGTO.: " & Mid(Ds_Forma_Pagamento_ECF, 1, 31) & vbCrLf

                                            Cabecalho_Cru = Cabecalho_Cru & "+----------------------------------------------+" & vbCrLf
                                            ' The two caption lines match the two lines written
                                            ' per item below: code and description first, then
                                            ' quantity, unit, unit price and total.
                                            Cabecalho_Cru = Cabecalho_Cru & " PRODUTO   DESCRICAO                            " & vbCrLf
                                            Cabecalho_Cru = Cabecalho_Cru & "       QTDE    UN  VL.UNIT. TOTAL               " & vbCrLf
                                            Cabecalho_Cru = Cabecalho_Cru & "+----------------------------------------------+" & vbCrLf

                                            'Itens do Carnê.
                                            With Rst_Itens
                                                ' Rst_Itens gets its connection and client cursor
                                                ' here on every confirmed row, because it is
                                                ' replaced by a fresh object after each use.
                                                .ActiveConnection = ConexaoBd.CnBanco
                                                .CursorLocation = CursorLocationEnum.adUseClient

                                                ' Items are read from the sale's item table by the
                                                ' row's CD_PDV, not by the launch code. WITH
                                                ' (NOLOCK) lets the read proceed without taking SQL
                                                ' Server shared locks.
                                                sSQL = " SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, DS_UNIDADE, VL_UNITARIO, VL_TOTAL" &
                                                       " FROM DBO.TBL_PDV_ITENS WITH (NOLOCK)" &
                                                       " WHERE CD_PDV = " & Cd_Pdv

#Disable Warning BC42030
                                                ' Retry loop around the open: a success leaves at
                                                ' once, and on an exception Get_DeadLock decides
                                                ' from the message whether to try again. When it
                                                ' returns False, the loop ends with the recordset
                                                ' still closed. The RecordCount read below then
                                                ' raises an ADO error on the closed object, which
                                                ' reaches the outer Catch.
                                                Do
                                                    ' The open asks for adOpenDynamic. With the client
                                                    ' cursor set above, ADO supplies a static snapshot
                                                    ' instead, and that snapshot is what makes
                                                    ' RecordCount usable.
                                                    Try
                                                        'Abre Recordset.
                                                        .Open(sSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                                        Exit Do
                                                    Catch ex As Exception
                                                        'Tratamento de DeadLock, Aguarda 1 Segundo e Tenta Novamente.
                                                        If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, "", ex.Message) = False Then
                                                            Exit Do
                                                        End If
                                                    End Try
                                                Loop
#Enable Warning BC42030

                                                sSQL = String.Empty

                                                ' With no items, Itens_Cru stays empty, but the
                                                ' header, totals and slips are still built and
                                                ' printed.
                                                If .RecordCount > 0 Then

                                                    ' The status message changes only when there are
                                                    ' items to list.
                                                    frm_Principal.st_Status.Text = "AGUARDE... IMPRIMINDO ITENS."

                                                    Do While .EOF = False
                                                        ' Each item takes two lines. The first holds the
                                                        ' material code padded to 8 digits and up to 63
                                                        ' characters of description. The indented second
                                                        ' line holds the quantity with three decimals and
                                                        ' group separators, the unit, and unit price and
                                                        ' line total in "Standard" form with two decimals.
                                                        ' For example, a quantity of 1234.5 shows as
                                                        ' 1.234,500 in a comma-decimal culture.
                                                        Itens_Cru = Itens_Cru & Format(CDbl(.Fields("CD_MATERIAL").Value), "00000000") & "  " &
                                                            Mid(.Fields("DS_MATERIAL").Value, 1, 63) & vbCrLf

                                                        '         333       AGUACATE BCO.FALSO 755      G
                                                        '      00000,000  QIL USADO NO TEMPERO  KG     23,222     12.000,00
                                                        Itens_Cru = Itens_Cru & "       " & Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") & "  " &
                                                            .Fields("DS_UNIDADE").Value & "  " & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") & "   " &
                                                            Format(CDbl(.Fields("VL_TOTAL").Value), "Standard") & vbCrLf

                                                        ' Without this advance the Do While would not reach
                                                        ' EOF.
                                                        .MoveNext()
                                                    Loop
                                                End If
                                                ' The items recordset is closed and then swapped for
                                                ' a new object, so the next confirmed row opens a
                                                ' fresh one and sets its connection again at the top
                                                ' of that block.
                                                .Close()
                                            End With
                                            Rst_Itens = New ADODB.Recordset

                                            ' Rodape_Cont holds the total and the booklet
                                            ' identity. It is printed right after the item list,
                                            ' which is why it starts with a blank line and a
                                            ' frame.
                                            Rodape_Cont = Rodape_Cont & vbCrLf
                                            Rodape_Cont = Rodape_Cont & "+----------------------------------------------+" & vbCrLf
                                            ' The total goes out through CDbl with no space after
                                            ' the arrow and no format, so the decimals shown
                                            ' follow the number itself: 150.50 appears as ->>150,5
                                            ' in a comma-decimal culture.
                                            Rodape_Cont = Rodape_Cont & "TOTAL GERAL DA VENDA ->>" & CDbl(Vl_Total) & vbCrLf
                                            ' The vendor line keeps the code in full and cuts the
                                            ' name to 24 characters.
                                            Rodape_Cont = Rodape_Cont & "VENDEDOR.: " & Cod_Vendedor & " - " & Mid(Ds_Vendedor, 1, 24) & vbCrLf
                                            Rodape_Cont = Rodape_Cont & "+----------------------------------------------+" & vbCrLf
                                            Rodape_Cont = Rodape_Cont & "|             CARNE DE PRESTACOES              |" & vbCrLf
                                            Rodape_Cont = Rodape_Cont & "+----------------------------------------------+" & vbCrLf
                                            ' The customer line joins the branch code, the
                                            ' customer code padded to 8 digits and the first 20
                                            ' characters of the name. CDbl makes a non-numeric
                                            ' CD_CLIENTE throw.
                                            Rodape_Cont = Rodape_Cont & "CLIENTE..: " & Format(Codigo_Filial, "000") & " " & Format(CDbl(Cod_Cliente), "00000000") & " - " & Mid(Ds_Cliente, 1, 20) & vbCrLf
                                            Rodape_Cont = Rodape_Cont & "CONTRATO.: " & Format(Codigo_Filial, "000") & " " & Format(CDbl(Cod_Lancamento), "00000000") & vbCrLf
                                            Rodape_Cont = Rodape_Cont & "+______________________________________________+" & vbCrLf
                                            Rodape_Cont = Rodape_Cont & vbCrLf

                                            'Parcelas do Carnê.
                                            .MoveFirst()
                                            ' The first pass over the installments builds the
                                            ' slips. Paid rows go to RodapeAssinaturaCRU with a
                                            ' paid stamp, and open rows go to RodapeAssinaturaPRE
                                            ' with their value. Each open row also gets its
                                            ' barcode number written to the database.
                                            Do While .EOF = False

                                                ' An installment counts as paid when VL_SALDO
                                                ' compares equal to the text "0,00", a zero written
                                                ' with a comma decimal. Any other balance goes to
                                                ' the open branch.
                                                If .Fields("VL_SALDO").Value = "0,00" Then

                                                    'Parcela Quitada.
                                                    prestacao = .Fields("NR_PARCELA").Value
                                                    ' The due date is formatted day first, a
                                                    ' 10-character value that PadRight(12) widens so the
                                                    ' VALOR column lines up across slips.
                                                    Vencimento_Ats = Format(CDate(.Fields("DT_VENCIMENTO").Value), "dd/MM/yyyy")
                                                    ' Paid slips show the value "0,00" instead of
                                                    ' VL_PARCELA.
                                                    Valor_Ats = "0,00"

                                                    ' The slip number is the running position Atraso
                                                    ' over the total row count, for example 2/5, not
                                                    ' NR_PARCELA.
                                                    RodapeAssinaturaCRU = RodapeAssinaturaCRU & "                  PRESTACAO: " & Atraso & "/" & .RecordCount & vbCrLf
                                                    RodapeAssinaturaCRU = RodapeAssinaturaCRU & vbCrLf
                                                    ' VALOR is padded to the right to 10 characters. A
                                                    ' longer value simply makes the line longer.
                                                    RodapeAssinaturaCRU = RodapeAssinaturaCRU & "VENCIMENTO: " & Vencimento_Ats.PadRight(12, " ") & "   VALOR: " & Valor_Ats.PadRight(10, " ") & vbCrLf
                                                    RodapeAssinaturaCRU = RodapeAssinaturaCRU & vbCrLf
                                                    ' The centered paid stamp replaces the cut-out area
                                                    ' that open slips receive through
                                                    ' RodapeAssinaturaCONT.
                                                    RodapeAssinaturaCRU = RodapeAssinaturaCRU & "                *** QUITADA ***                 " & vbCrLf
                                                    RodapeAssinaturaCRU = RodapeAssinaturaCRU & vbCrLf
                                                    RodapeAssinaturaCRU = RodapeAssinaturaCRU & "+______________________________________________+" & vbCrLf
                                                    RodapeAssinaturaCRU = RodapeAssinaturaCRU & vbCrLf

                                                    ' Paid rows still advance the counter, so numbering
                                                    ' and the NR_PARCELA used in the update stay tied to
                                                    ' row position.
                                                    Atraso = Atraso + 1
                                                Else
                                                    ' prestacao is taken from the counter here, while
                                                    ' the contract table below prints NR_PARCELA. The
                                                    ' two agree only when the rows come back in
                                                    ' NR_PARCELA order starting at 1.
                                                    prestacao = Atraso
                                                    Vencimento_Ats = Format(CDate(.Fields("DT_VENCIMENTO").Value), "dd/MM/yyyy")
                                                    ' Open slips print VL_PARCELA as stored, not the
                                                    ' remaining VL_SALDO.
                                                    Valor_Ats = .Fields("VL_PARCELA").Value
                                                    RodapeAssinaturaPRE = RodapeAssinaturaPRE & "                  PRESTACAO: " & Atraso & "/" & .RecordCount & vbCrLf
                                                    RodapeAssinaturaPRE = RodapeAssinaturaPRE & vbCrLf
                                                    ' After this slip's text, the barcode number is the
                                                    ' counter followed by the 3-digit branch code and
                                                    ' the 8-digit launch code. Slip 2 of branch 1,
                                                    ' launch 1234, gives 2, 001 and 00001234, that is
                                                    ' 200100001234. That is 12 digits while the counter
                                                    ' is below 10 and 13 digits from slip 10 on. The
                                                    ' number is written unquoted into NR_CODIGO_BARRAS
                                                    ' of the parcel whose NR_PARCELA equals the counter,
                                                    ' before anything is printed.
                                                    RodapeAssinaturaPRE = RodapeAssinaturaPRE & "VENCIMENTO: " & Vencimento_Ats.PadRight(12, " ") & "   VALOR: " & Valor_Ats.PadRight(10, " ") & vbCrLf
                                                    RodapeAssinaturaPRE = RodapeAssinaturaPRE & vbCrLf

                                                    'Código de Barra.
                                                    ContPar = Atraso & Format(Codigo_Filial, "000") & Format(CDbl(Cod_Lancamento), "00000000")

                                                    'Grava Numero do Carnê.
                                                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET NR_CODIGO_BARRAS = " & ContPar & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Atraso)

                                                    ' RodapeAssinaturaCONT receives a blank line, a cut
                                                    ' line and another blank line per open slip, so its
                                                    ' height grows with the number of unpaid
                                                    ' installments.
                                                    RodapeAssinaturaCONT = RodapeAssinaturaCONT & vbCrLf
                                                    RodapeAssinaturaCONT = RodapeAssinaturaCONT & "+______________________________________________+" & vbCrLf
                                                    RodapeAssinaturaCONT = RodapeAssinaturaCONT & vbCrLf
                                                    ' The counter advances the same way as in the paid
                                                    ' branch, so the next row's barcode and update use
                                                    ' the next position.
                                                    Atraso = Atraso + 1
                                                End If

                                                .MoveNext()
                                            Loop

                                            'Contrato

                                            RodapeAssinaturaCONT = RodapeAssinaturaCONT & vbCrLf
                                            ' The contract title follows the per-slip cut lines in
                                            ' the same string, so whichever report prints
                                            ' RodapeAssinaturaCONT also carries this heading.
                                            RodapeAssinaturaCONT = RodapeAssinaturaCONT & "+----------------------------------------------+" & vbCrLf
                                            RodapeAssinaturaCONT = RodapeAssinaturaCONT & "|         CONTRATO DE COMPRA A CREDITO         |" & vbCrLf
                                            RodapeAssinaturaCONT = RodapeAssinaturaCONT & "+----------------------------------------------+" & vbCrLf
                                            RodapeAssinaturaCONT = RodapeAssinaturaCONT & vbCrLf
                                            ' This contract wording is built again, identically,
                                            ' in Itens_Cont below, and the contract report prints
                                            ' both copies.
                                            Itens_Assinatura = Itens_Assinatura & "O COMPRADOR COMPROMETE-SE A EFETUAR O PAGAMENTO" & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "DO VALOR DESTE CARNE NESTA SEDE DE ACORDO COM" & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "CONDICOES ESTABELECIDAS NESTE. A LIQUIDACAO SERA" & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "EFETUADA ATRAVES DO PAGAMENTO DAS PARCELAS." & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "ATRASOS DE PAGAMENTOS SERAO CORRIGIDOS CONFORME" & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "A LEI EM VIGOR. EU ABAIXO ASSINADO, AUTORIZO A " & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "VENDEDORA A MANTER EM SEUS REGISTROS O CADASTRO" & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "ATUALIZADO DOS MEUS DADOS PESSOAIS E, EM CASO DE" & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "INADIMPLENCIA, EFETUAR O REGISTRO DE MEU NOME NO " & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "CADASTRO DO SPC, APOS PREVIA COMUNICACAO." & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "PARA TAL, COMPROMETO - ME EM MANTER A LOJA COM" & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "MEUS DADOS ATUALIZADOS." & vbCrLf
                                            Itens_Assinatura = Itens_Assinatura & "+----------------------------------------------+" & vbCrLf
                                            ' Pre_Cabecalho is the customer summary and signature
                                            ' area. It holds the customer code without the branch
                                            ' prefix and the name cut to 25 characters. It
                                            ' continues with the total through CDbl and the
                                            ' vendor, then two blank lines above the signature
                                            ' rule and the CPF/CNPJ number as stored.
                                            Pre_Cabecalho = Pre_Cabecalho & "CLIENTE..: " & Format(CDbl(Cod_Cliente), "00000000") & " - " & Mid(Ds_Cliente, 1, 25) & vbCrLf
                                            Pre_Cabecalho = Pre_Cabecalho & "CONTRATO.: " & Format(Codigo_Filial, "000") & " " & Format(CDbl(Cod_Lancamento), "00000000") & vbCrLf
                                            Pre_Cabecalho = Pre_Cabecalho & "VALOR R$.: " & CDbl(Vl_Total) & vbCrLf
                                            ' Dt_Data is the server clock read at the start, so a
                                            ' reprinted booklet shows the reprint date here while
                                            ' its headers keep the sale date.
                                            Pre_Cabecalho = Pre_Cabecalho & "EMISSAO..: " & Format(CDate(Dt_Data), "dd/MM/yyyy") & vbCrLf
                                            Pre_Cabecalho = Pre_Cabecalho & "VENDEDOR.: " & Cod_Vendedor & " - " & Mid(Ds_Vendedor, 1, 25) & vbCrLf
                                            Pre_Cabecalho = Pre_Cabecalho & "+______________________________________________+" & vbCrLf
                                            Pre_Cabecalho = Pre_Cabecalho & vbCrLf
                                            Pre_Cabecalho = Pre_Cabecalho & vbCrLf
                                            Pre_Cabecalho = Pre_Cabecalho & "ASS:___________________________________________+" & vbCrLf
                                            Pre_Cabecalho = Pre_Cabecalho & "CLIENTE.: " & Mid(Ds_Cliente, 1, 38) & vbCrLf
                                            Pre_Cabecalho = Pre_Cabecalho & "CPF/CNPJ: " & Cnpj_Cliente & vbCrLf

                                            'Cabeçalho Pré-Impresso.
                                            Atraso = "0"

                                            ' The contract-copy header repeats the sale header of
                                            ' Cabecalho_Cru, adds the total and vendor lines, and
                                            ' ends with the contract title.
                                            Cabecalho_Cont = Cabecalho_Cont & "+----------------------------------------------+" & vbCrLf
                                            Cabecalho_Cont = Cabecalho_Cont & "NUMERO.........: " & Format(Codigo_Filial, "000") & " " & Format(CDbl(Cod_Lancamento), "00000000") & vbCrLf
                                            Cabecalho_Cont = Cabecalho_Cont & "DATA VENDA.....: " & Format(CDate(Dt_Pdv), "dd/MM/yyyy") & vbCrLf
                                            Cabecalho_Cont = Cabecalho_Cont & "CUPOM FISCAL...: " & Format(CDbl(Cupom_Fiscal), "0000000000") & vbCrLf
                                            Cabecalho_Cont = Cabecalho_Cont & "CONDICAO PAGTO.: " & Mid(Ds_Forma_Pagamento_ECF, 1, 31) & vbCrLf
                                            ' The total is printed through CDbl without a format,
                                            ' as in Rodape_Cont, so both show the same digits.
                                            Cabecalho_Cont = Cabecalho_Cont & "TOTAL GERAL DA VENDA ->>" & CDbl(Vl_Total) & vbCrLf
                                            Cabecalho_Cont = Cabecalho_Cont & "VENDEDOR.......: " & Cod_Vendedor & " - " & Mid(Ds_Vendedor, 1, 24) & vbCrLf
                                            Cabecalho_Cont = Cabecalho_Cont & "+----------------------------------------------+" & vbCrLf
                                            Cabecalho_Cont = Cabecalho_Cont & "|         CONTRATO DE COMPRA A CREDITO         |" & vbCrLf
                                            Cabecalho_Cont = Cabecalho_Cont & "+----------------------------------------------+" & vbCrLf
                                            Cabecalho_Cont = Cabecalho_Cont & vbCrLf
                                            Itens_Cont = Itens_Cont & "O COMPRADOR COMPROMETE-SE A EFETUAR O PAGAMENTO" & vbCrLf
                                            Itens_Cont = Itens_Cont & "DO VALOR DESTE CARNE NESTA SEDE DE ACORDO COM" & vbCrLf
                                            Itens_Cont = Itens_Cont & "CONDICOES ESTABELECIDAS NESTE. A LIQUIDACAO SERA" & vbCrLf
                                            Itens_Cont = Itens_Cont & "EFETUADA ATRAVES DO PAGAMENTO DAS PARCELAS." & vbCrLf
                                            Itens_Cont = Itens_Cont & "ATRASOS DE PAGAMENTOS SERAO CORRIGIDOS CONFORME" & vbCrLf
                                            Itens_Cont = Itens_Cont & "A LEI EM VIGOR. EU ABAIXO ASSINADO, AUTORIZO A " & vbCrLf
                                            Itens_Cont = Itens_Cont & "VENDEDORA A MANTER EM SEUS REGISTROS O CADASTRO" & vbCrLf
                                            Itens_Cont = Itens_Cont & "ATUALIZADO DOS MEUS DADOS PESSOAIS E, EM CASO DE" & vbCrLf
                                            Itens_Cont = Itens_Cont & "INADIMPLENCIA, EFETUAR O REGISTRO DE MEU NOME NO " & vbCrLf
                                            Itens_Cont = Itens_Cont & "CADASTRO DO SPC, APOS PREVIA COMUNICACAO." & vbCrLf
                                            Itens_Cont = Itens_Cont & "PARA TAL, COMPROMETO - ME EM MANTER A LOJA COM" & vbCrLf
                                            Itens_Cont = Itens_Cont & "MEUS DADOS ATUALIZADOS." & vbCrLf
                                            Itens_Cont = Itens_Cont & "+----------------------------------------------+" & vbCrLf
                                            ' Dados_Cont repeats the customer summary of
                                            ' Pre_Cabecalho and then opens the installment table
                                            ' that Pre_Itens fills.
                                            Dados_Cont = Dados_Cont & "CLIENTE..: " & Format(CDbl(Cod_Cliente), "00000000") & " - " & Mid(Ds_Cliente, 1, 25) & vbCrLf
                                            Dados_Cont = Dados_Cont & "CONTRATO.: " & Format(Codigo_Filial, "000") & " " & Format(CDbl(Cod_Lancamento), "00000000") & vbCrLf
                                            Dados_Cont = Dados_Cont & "VALOR R$.: " & CDbl(Vl_Total) & vbCrLf
                                            Dados_Cont = Dados_Cont & "EMISSAO..: " & Format(CDate(Dt_Data), "dd/MM/yyyy") & vbCrLf
                                            Dados_Cont = Dados_Cont & "VENDEDOR.: " & Cod_Vendedor & " - " & Mid(Ds_Vendedor, 1, 25) & vbCrLf
                                            Dados_Cont = Dados_Cont & "+______________________________________________+" & vbCrLf
                                            Dados_Cont = Dados_Cont & vbCrLf
                                            Dados_Cont = Dados_Cont & "                 PRESTACOES                      " & vbCrLf
                                            Dados_Cont = Dados_Cont & "+----------------------------------------------+" & vbCrLf
                                            ' This caption frames three columns: the loop below
                                            ' fills the date and value columns with PadLeft widths
                                            ' of 12 and 14 characters.
                                            Dados_Cont = Dados_Cont & "|  PARCELA      |  VENCIMENTO  |     VALOR     |" & vbCrLf
                                            Dados_Cont = Dados_Cont & "+----------------------------------------------+" & vbCrLf

                                            'Parcelas do Carnê
                                            Rst_Vcto.MoveFirst()
                                            ' The second pass over the same installments builds
                                            ' the contract table. It names Rst_Vcto explicitly,
                                            ' and it lists paid rows with a zero value instead of
                                            ' leaving them out.
                                            Do While Rst_Vcto.EOF = False

                                                ' The paid test is the same comparison with "0,00"
                                                ' as in the slip loop, so both passes classify every
                                                ' row alike.
                                                If Rst_Vcto.Fields("VL_SALDO").Value = "0,00" Then
                                                    ' Here the printed number is NR_PARCELA itself,
                                                    ' padded on the left to 2 characters: 3 becomes " 3"
                                                    ' and gives "|PRESTACAO  3/5 |". Numbers of three or
                                                    ' more digits make the row wider.
                                                    prestacao = Rst_Vcto.Fields("NR_PARCELA").Value
                                                    Vencimento_Ats = Format(CDate(Rst_Vcto.Fields("DT_VENCIMENTO").Value), "dd/MM/yyyy")
                                                    Valor_Ats = "0,00"
                                                    ' The date is padded on the left to 12 characters
                                                    ' and the value to 14, between bars. Paid rows are
                                                    ' followed by a blank line and open rows are not, so
                                                    ' the table's spacing varies with the paid pattern.
                                                    Pre_Itens = Pre_Itens & "|PRESTACAO " & prestacao.PadLeft(2, " ") & "/" & Rst_Vcto.RecordCount & " | " & Vencimento_Ats.PadLeft(12, " ") & " | " & Valor_Ats.PadLeft(14, " ") & "|" & vbCrLf
                                                    Pre_Itens = Pre_Itens & vbCrLf
                                                Else
                                                    prestacao = Rst_Vcto.Fields("NR_PARCELA").Value
                                                    Vencimento_Ats = Format(CDate(Rst_Vcto.Fields("DT_VENCIMENTO").Value), "dd/MM/yyyy")
                                                    ' Open rows show VL_PARCELA as text, and its width
                                                    ' depends on how the field converts to String.
                                                    Valor_Ats = Rst_Vcto.Fields("VL_PARCELA").Value
                                                    Pre_Itens = Pre_Itens & "|PRESTACAO " & prestacao.PadLeft(2, " ") & "/" & Rst_Vcto.RecordCount & " | " & Vencimento_Ats.PadLeft(12, " ") & " | " & Valor_Ats.PadLeft(14, " ") & "|" & vbCrLf
                                                End If

                                                Rst_Vcto.MoveNext()
                                            Loop

                                            ' The signature rule is repeated for the contract
                                            ' copy, with the name cut to 38 characters and the
                                            ' CPF/CNPJ as stored.
                                            Rodape_Pre = Rodape_Pre & "+----------------------------------------------+" & vbCrLf
                                            Rodape_Pre = Rodape_Pre & vbCrLf
                                            Rodape_Pre = Rodape_Pre & vbCrLf
                                            Rodape_Pre = Rodape_Pre & "ASS:___________________________________________+" & vbCrLf
                                            Rodape_Pre = Rodape_Pre & "CLIENTE.: " & Mid(Ds_Cliente, 1, 38) & vbCrLf
                                            Rodape_Pre = Rodape_Pre & "CPF/CNPJ: " & Cnpj_Cliente & vbCrLf

                                            'Imprimindo Carnê
                                            Select Case Codigo_Modelo_Impressora

                                                'Carnê Cru
                                                Case ModeloImpressora.Pririro 'Pririro MP-2100 TH FI
                                                    'Cabeçalho
                                                    With Global.Pririro.Fiscal.ECF.ImpressoraFiscal.Construir
                                                        ' This model prints through the device object built
                                                        ' by ImpressoraFiscal.Construir, in two management
                                                        ' reports. The first holds the sale header, items,
                                                        ' totals, paid and open slips, the barcode and then
                                                        ' the contract cut lines. The second holds the
                                                        ' contract text and the signature blocks.
                                                        Rst_Vcto.MoveFirst()
                                                        ' A management report still open on the device is
                                                        ' closed before a new one is opened. The same check
                                                        ' runs again before the second report.
                                                        If .OperacaoNaoFiscal.Status.GerencialAberto Then .OperacaoNaoFiscal.Relatorio.Fechar()

                                                        .OperacaoNaoFiscal.AbrirGerencial()
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Cabecalho_Cru)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Itens_Cru)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Rodape_Cont)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(RodapeAssinaturaCRU)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(RodapeAssinaturaPRE)

                                                        'BARRAS
                                                        iRetorno = Pririro_FI_ConfiguraCodigoBarrasMFD(70, 1, 2, 0, 45)
                                                        ' The barcode is printed from ContPar, the value of
                                                        ' the last open slip built above, after the fixed
                                                        ' configuration call on the previous line. Both
                                                        ' results go to iRetorno.
                                                        iRetorno = Pririro_FI_CodigoBarrasEAN13MFD(ContPar)

                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(RodapeAssinaturaCONT)
                                                        ' Closing the first report before opening the second
                                                        ' splits the booklet into two separate printouts.
                                                        .OperacaoNaoFiscal.Relatorio.Fechar()

                                                        If .OperacaoNaoFiscal.Status.GerencialAberto Then .OperacaoNaoFiscal.Relatorio.Fechar()

                                                        .OperacaoNaoFiscal.AbrirGerencial()
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Itens_Assinatura)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Pre_Cabecalho)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Cabecalho_Cont)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Itens_Cont)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Dados_Cont)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Pre_Itens)
                                                        .OperacaoNaoFiscal.Relatorio.Imprimir(Rodape_Pre)
                                                        .OperacaoNaoFiscal.Relatorio.Fechar()
                                                    End With



                                                ' This model prints the same two reports through its
                                                ' text calls, with the barcode and the contract cut
                                                ' lines inside the first report. Each call
                                                ' overwrites iRetorno, so the checks at the end see
                                                ' only the last text call and the closing call,
                                                ' where 1 means success.
                                                Case ModeloImpressora.Daruma 'Daruma FS600-MFD - SAT - NFC-e
                                                    Rst_Vcto.MoveFirst()
                                                    iRetorno = iRGAbrir_ECF_Daruma("REL. GERENCIAL")
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Cabecalho_Cru)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Itens_Cru)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Rodape_Cont)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(RodapeAssinaturaCRU)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(RodapeAssinaturaPRE)

                                                    ' The barcode goes out as text parameters with
                                                    ' ContPar as the data. The other parameter strings
                                                    ' are fixed for this model.
                                                    iRetorno = iImprimirCodigoBarras_ECF_Daruma("1", "1", "100", ContPar, "0", "h", "")


                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(RodapeAssinaturaCONT)
                                                    iRetorno = iRGFechar_ECF_Daruma()

                                                    Atraso = "0"

                                                    'Assinatura
                                                    iRetorno = iRGAbrir_ECF_Daruma("REL. GERENCIAL")
                                                    ' The second report starts with the contract wording
                                                    ' and then follows the same block order as the other
                                                    ' branches.
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Itens_Assinatura)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Pre_Cabecalho)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Cabecalho_Cont)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Itens_Cont)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Dados_Cont)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Pre_Itens)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Rodape_Pre)

                                                    ' A failure code from the last text call is handed
                                                    ' to the display routine, and the report is closed
                                                    ' afterward either way.
                                                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                                    iRetorno = iRGFechar_ECF_Daruma()

                                                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                                                ' Two models share the generic DLLG2 command
                                                ' interface. Parameters are queued with
                                                ' DLLG2_AdicionaParam and run by
                                                ' DLLG2_ExecutaComando, and
                                                ' FiscNet_Verifica_iRetorno_Impressora inspects
                                                ' iRetorno_FiscNet after each command.
                                                ' FiscNet_Limpa_Parametros runs before most new sets
                                                ' of parameters. Unlike the two branches above,
                                                ' RodapeAssinaturaCONT opens the second report here.
                                                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'Urano US-2000 TH FI - 'EPSON TM-U220 FI 'Epson M200

                                                    'CRÚ
                                                    'DLL Genérica.
                                                    Rst_Vcto.MoveFirst()

                                                    ' Opening the management report needs only the
                                                    ' report name as a parameter, and the next command
                                                    ' checks the result right away.
                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: AbreGerencial", True)

                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Cabecalho_Cru, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    ' Each block is queued as a single TextoLivre
                                                    ' parameter holding the whole multi-line string, so
                                                    ' one ImprimeTexto call prints one block with its
                                                    ' line breaks.
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Itens_Cru, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Rodape_Cont, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", RodapeAssinaturaCRU, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", RodapeAssinaturaPRE, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                    'Código de Barras
                                                    FiscNet_Limpa_Parametros()
                                                    ' In this branch the barcode is printed through the
                                                    ' same ConfiguraCodigoBarrasMFD and
                                                    ' CodigoBarrasEAN13MFD calls and fixed settings as
                                                    ' the first branch, not through a DLLG2 command.
                                                    ' Their result lands in iRetorno rather than
                                                    ' iRetorno_FiscNet.
                                                    iRetorno = Pririro_FI_ConfiguraCodigoBarrasMFD(70, 1, 2, 0, 45)
                                                    iRetorno = Pririro_FI_CodigoBarrasEAN13MFD(ContPar)

                                                    ' EncerraDocumento closes the first management
                                                    ' report, and the second report opens with a new
                                                    ' AbreGerencial below.
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    'ASSINATURA
                                                    'DLL genérica para os demais clientes.
                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: AbreGerencial", True)

                                                    FiscNet_Limpa_Parametros()
                                                    ' RodapeAssinaturaCONT is the first block of the
                                                    ' second report here, so the contract cut lines
                                                    ' print after the report break instead of right
                                                    ' after the barcode.
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", RodapeAssinaturaCONT, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Itens_Assinatura, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Pre_Cabecalho, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Cabecalho_Cont, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Itens_Cont, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Dados_Cont, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Pre_Itens, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Rodape_Pre, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    FiscNet_Limpa_Parametros()
                                                    ' The last command runs with an empty queue and
                                                    ' closes the contract report.
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                                                    FiscNet_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                ' This model uses the same two-report split as the
                                                ' DLLG2 branch: the first report ends with the
                                                ' barcode and the second starts with
                                                ' RodapeAssinaturaCONT. Opening and closing are
                                                ' checked one by one. The text calls are covered
                                                ' only through the value each check finds in
                                                ' iRetorno.
                                                Case ModeloImpressora.Epson 'Epson TM-U220 DC
                                                    'CRU
                                                    'Epson

                                                    Rst_Vcto.MoveFirst()
                                                    ' On this driver a return of 0 means success, unlike
                                                    ' the Daruma, Elgin, Sweda and Pririro calls, where
                                                    ' success is 1.
                                                    iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial("1")
                                                    If iRetorno <> 0 Then
                                                        Epson_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                                                    End If

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Cabecalho_Cru)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Itens_Cru)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Rodape_Cont)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(RodapeAssinaturaCRU)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(RodapeAssinaturaPRE)

                                                    ' The barcode is printed from ContPar with fixed
                                                    ' numeric settings for this driver. Its return value
                                                    ' is what the next check examines, so the five text
                                                    ' calls before it are not covered by that check.
                                                    iRetorno = EPSON_NaoFiscal_Imprimir_Codigo_Barras(2, 100, 4, 2, 0, ContPar)

                                                    If iRetorno <> 0 Then
                                                        Epson_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - EPSON_NaoFiscal_Imprimir_LinhaEX")
                                                    End If

                                                    iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)

                                                    If iRetorno <> 0 Then
                                                        Epson_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")
                                                    End If

                                                    ' The second report opens with the same argument as
                                                    ' the first and is checked the same way.
                                                    iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial("1")
                                                    If iRetorno <> 0 Then
                                                        Epson_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                                                    End If

                                                    'Assinatura
                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(RodapeAssinaturaCONT)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Itens_Assinatura)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Pre_Cabecalho)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Cabecalho_Cont)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Itens_Cont)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Dados_Cont)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Pre_Itens)

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Rodape_Pre)

                                                    ' This check covers Rodape_Pre, the last block
                                                    ' written to the contract report.
                                                    If iRetorno <> 0 Then
                                                        Epson_Verifica_iRetorno_Impressora("GERA CARNE - EPSON_NaoFiscal_Imprimir_LinhaEX")
                                                    End If

                                                    iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)

                                                    If iRetorno <> 0 Then
                                                        Epson_Verifica_iRetorno_Impressora("GERA CARNE - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")
                                                    End If

                                                ' This model prints both reports without a barcode
                                                ' call, so ContPar reaches the database through the
                                                ' update above but is not printed. Checks run after
                                                ' each open, after the last text call of each report
                                                ' and after each close, with 1 as the success value.
                                                Case ModeloImpressora.ElginX5 'Elgin i9-ECF-MFD
                                                    'Cabeçalho
                                                    Rst_Vcto.MoveFirst()
                                                    iRetorno = Elgin_AbreRelatorioGerencial()
                                                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Elgin_AbreRelatorioGerencial")

                                                    iRetorno = Elgin_RelatorioGerencial(Cabecalho_Cru)
                                                    iRetorno = Elgin_RelatorioGerencial(Itens_Cru)
                                                    iRetorno = Elgin_RelatorioGerencial(Rodape_Cont)
                                                    iRetorno = Elgin_RelatorioGerencial(RodapeAssinaturaCRU)
                                                    iRetorno = Elgin_RelatorioGerencial(RodapeAssinaturaPRE)
                                                    ' iRetorno here holds the result of
                                                    ' RodapeAssinaturaPRE, the last of the five text
                                                    ' calls.
                                                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Elgin_RelatorioGerencial")

                                                    iRetorno = Elgin_FechaRelatorioGerencial()
                                                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Elgin_FechaRelatorioGerencial")

                                                    'Assinatura

                                                    iRetorno = Elgin_AbreRelatorioGerencial()
                                                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Elgin_AbreRelatorioGerencial")

                                                    iRetorno = Elgin_RelatorioGerencial(RodapeAssinaturaCONT)
                                                    ' The second report begins with
                                                    ' RodapeAssinaturaCONT, followed by the contract
                                                    ' wording and signature blocks in the same order as
                                                    ' the other branches.
                                                    iRetorno = Elgin_RelatorioGerencial(Itens_Assinatura)
                                                    iRetorno = Elgin_RelatorioGerencial(Pre_Cabecalho)
                                                    iRetorno = Elgin_RelatorioGerencial(Cabecalho_Cont)
                                                    iRetorno = Elgin_RelatorioGerencial(Itens_Cont)
                                                    iRetorno = Elgin_RelatorioGerencial(Dados_Cont)
                                                    iRetorno = Elgin_RelatorioGerencial(Pre_Itens)
                                                    iRetorno = Elgin_RelatorioGerencial(Rodape_Pre)
                                                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Elgin_RelatorioGerencial")

                                                    iRetorno = Elgin_FechaRelatorioGerencial()
                                                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Elgin_FechaRelatorioGerencial")


                                                ' This model follows the first branch's layout for
                                                ' the first report but moves RodapeAssinaturaCONT to
                                                ' the second report. Its barcode uses
                                                ' ECF_ConfiguraCodigoBarrasMFD and
                                                ' ECF_CodigoBarrasEAN13MFD with the same fixed
                                                ' settings as the other MFD barcode calls.
                                                Case ModeloImpressora.Sweda 'Sweda SI-150 MFD TH FI
                                                    'Cabeçalho

                                                    Rst_Vcto.MoveFirst()
                                                    iRetorno = ECF_AbreRelatorioGerencial()
                                                    If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - ECF_AbreRelatorioGerencial")

                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Cabecalho_Cru)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Itens_Cru)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Rodape_Cont)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(RodapeAssinaturaCRU)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(RodapeAssinaturaPRE)

                                                    'Compatibiliza o Código de Barras com o Sweda SI-150 MFD.
                                                    iRetorno = ECF_ConfiguraCodigoBarrasMFD(70, 1, 2, 0, 45)
                                                    iRetorno = ECF_CodigoBarrasEAN13MFD(ContPar)

                                                    ' This check sees the barcode call's result, not the
                                                    ' text calls before it.
                                                    If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - ECF_UsaRelatorioGerencialMFDTEF")

                                                    iRetorno = ECF_FechaRelatorioGerencial()
                                                    If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - ECF_FechaRelatorioGerencial")

                                                    'Assinatura
                                                    iRetorno = ECF_AbreRelatorioGerencial()
                                                    ' The second report's open result is overwritten by
                                                    ' the first text call, so it has no check of its
                                                    ' own.
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(RodapeAssinaturaCONT)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Itens_Assinatura)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Pre_Cabecalho)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Cabecalho_Cont)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Itens_Cont)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Dados_Cont)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Pre_Itens)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Rodape_Pre)

                                                    If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - ECF_UsaRelatorioGerencialMFDTEF")

                                                    iRetorno = ECF_FechaRelatorioGerencial()

                                                    If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - ECF_FechaRelatorioGerencial")

                                                ' The three fiscal-document models in this Case do
                                                ' not print the booklet on the device. The booklet
                                                ' is rendered from a report layout, filtered by a
                                                ' formula, after the print configuration form is
                                                ' shown.
                                                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe

                                                    'Formulário Padrão Pririro.
                                                    Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
                                                    ' The module-level frm_Chamou and
                                                    ' Ds_Formula_Relatorio are set here, and both must
                                                    ' be in place before Centra_Relatorio runs.
                                                    frm_Chamou = "frm_Carne"

                                                    ' Cod_Lancamento already holds the row's code from
                                                    ' the read above, so this branch filters by launch
                                                    ' code even when the method was called without one.
                                                    ' The PDV filter applies only when that code is not
                                                    ' numeric. A formula such as
                                                    ' {SEL_PDV_GERAR_CARNE.CD_LANCAMENTO} = 4567 selects
                                                    ' a single launch.
                                                    If IsNumeric(Cod_Lancamento) Then
                                                        'Busca Pelo Código do Lançamento.
                                                        Ds_Formula_Relatorio = "{SEL_PDV_GERAR_CARNE.CD_LANCAMENTO} = " & Cod_Lancamento

                                                    ElseIf IsNumeric(frm_Principal.st_PDV.Text) Then
                                                        'Busca Pelo Código do PDV.
                                                        Ds_Formula_Relatorio = "{SEL_PDV_GERAR_CARNE.CD_PDV} = " & frm_Principal.st_PDV.Text

                                                    End If

                                                    ' Centra_Relatorio receives the layout file name and
                                                    ' the window titles. It runs once per confirmed row,
                                                    ' so confirming several rows produces several report
                                                    ' runs.
                                                    Centra_Relatorio("rel_Carne_Contrato_Compra_PDV.lay", "Contrato Carnê.", "Contrato Carnê", True, 0)


                                                ' This model uses the FI management-report calls
                                                ' with a title looked up by Get_Relatorio. Its
                                                ' layout matches the first branch, except that
                                                ' RodapeAssinaturaCONT starts the second report.
                                                Case ModeloImpressora.PririroUsb
                                                    'Gera Carnê Preguiça.
                                                    Rst_Vcto.MoveFirst()

                                                    'Carnê Cru
                                                    Dim aRelatorioTitulo As String = "0"
                                                    ' The title is looked up once and reused for opening
                                                    ' both reports.
                                                    aRelatorioTitulo = Get_Relatorio("REL. GERENCIAL")
                                                    iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(aRelatorioTitulo)
                                                    If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Pririro_FI_AbreRelatorioGerencialMFD", False)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Cabecalho_Cru)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Itens_Cru)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Rodape_Cont)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(RodapeAssinaturaCRU)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(RodapeAssinaturaPRE)

                                                    'BARRAS
                                                    iRetorno = Pririro_FI_ConfiguraCodigoBarrasMFD(70, 1, 2, 0, 45)
                                                    iRetorno = Pririro_FI_CodigoBarrasEAN13MFD(ContPar)

                                                    ' This check sees only the result of the barcode
                                                    ' call just before it.
                                                    If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Pririro_FI_RelatorioGerencial", False)

                                                    iRetorno = Pririro_FI_FechaRelatorioGerencial()
                                                    If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Pririro_FI_FechaRelatorioGerencial", False)

                                                    'Assinatura.
                                                    iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(aRelatorioTitulo)
                                                    If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Pririro_FI_AbreRelatorioGerencialMFD", False)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(RodapeAssinaturaCONT)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Itens_Assinatura)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Pre_Cabecalho)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Cabecalho_Cont)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Itens_Cont)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Dados_Cont)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Pre_Itens)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(Rodape_Pre)

                                                    ' The second report is checked after Rodape_Pre, its
                                                    ' last block, and again after closing.
                                                    If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Pririro_FI_RelatorioGerencial", False)

                                                    iRetorno = Pririro_FI_FechaRelatorioGerencial()
                                                    If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Gera Carne Contrato Compra - Pririro_FI_FechaRelatorioGerencial", False)

                                            End Select
                                            '-------------------------------------------------------------------------------------------------
                                            ' Fim das Emissões de Carnê.
                                            '-------------------------------------------------------------------------------------------------


                                        End If 'Tem Titulos
                                    End With 'Rst_Vcto

                                End If 'Imprimir
                            End If 'Gerar Carnê Caixa

                            ' The loop moves to the next booklet row whether or not this one was
                            ' printed, so a lookup by PDV can produce several booklets, each with
                            ' its own prompt.
                            .MoveNext()
                        Loop

                    ElseIf IsNumeric(Cod_Lancamento) Or Trim(Cod_Lancamento) = "" Then
                        'Não cai dentro de Contas a Receber.
                        MsgBox("Lançamento não Localizado no Contas a Receber para Emissão do Carnê!", MsgBoxStyle.Critical, My.Application.Info.Title)
                        ' The warning just shown appears when the query returned nothing and the
                        ' caller passed either a numeric code or nothing at all. A non-numeric,
                        ' non-blank code that fell back to the PDV lookup gets no warning.
                        Cod_Lancamento = ""
                        Cnpj_Cliente = ""
                    End If

                End If 'sSQL
            End With 'Rst_Principal

            ' Each recordset is closed only when its State is 1 (open), since ADO raises an error
            ' on Close of a closed recordset. After closing, the reference is released.
            With Rst_Vcto 'Fecha o Recordset de Vencimento.
                If .State = 1 Then .Close()
            End With
            Rst_Vcto = Nothing

            With Rst_Principal 'Fecha o Recordset de Controle.
                If .State = 1 Then .Close()
            End With
            Rst_Principal = Nothing

            ' Registration happens once per run, even when several booklets were built. For the
            ' fiscal-document models it follows the report run instead of a device printout.
            If Imprimiu_Carne Then

                ' The main form's Grava_Demais_Documentos is called with type "RG" and the
                ' remaining arguments empty or False.
                Call frm_Principal.Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")

            End If

            ' Both status labels return to the ready text only here, after a normal finish.
            frm_Principal.st_Status.Text = "Pronto."
            frm_Principal.lbl_Produto.Text = "Pronto."

        Catch ex As Exception
            ' The error is reported with the method name appended as the origin of the event.
            ' Nothing already done is undone, including the barcode numbers already written and
            ' any report already printed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

End Module
