' Builds and prints a two-part delivery receipt for one point-of-sale sale: a customer copy and a
' control copy that the customer signs. Gera_Comprovante_Entrega reads the sale header from
' SEL_PDV and its items from SEL_PDV_ITENS over the shared connection cnBanco, and every query
' goes through Abrir_RecordSet. The sale fields become six CRLF-separated text blocks, three per
' copy. A Select Case on Codigo_Modelo_Impressora then sends those blocks to that printer's
' library inside one managerial report, or, for the two report-file models, prints a report layout
' instead. Shared variables link the steps: the duplicate-coupon search form returns its choice
' through Codigo_Pesquisado_Cupom_Duplicado, and the report path receives frm_Chamou and
' Ds_Formula_Relatorio. The status bar on frm_Principal is set at the start and reset to "Pronto."
' on a normal finish, and errors go to Trata_Erros.
Imports Pririro.Fiscal.ECF

Partial Module Procedures

    ''' <summary>
    ''' Prints the delivery receipt for one sale. The sale is found by its launch code
    ''' (Cod_Lancamento, matched to CD_PDV) or by its coupon number (Cod_Cupom). When both are
    ''' numeric, Cod_Lancamento wins in every query. When neither is numeric, no query runs and
    ''' only the Grava_Demais_Documentos test at the end is reached. Every lookup is also
    ''' limited to the current ECF serial, Nr_Fabricacao_ECF.
    ''' </summary>
    Public Sub Gera_Comprovante_Entrega(Optional Cod_Lancamento As String = "", Optional Cod_Cupom As String = "")

        ' Everything below runs inside this Try. An exception from a query, from a CStr or CDbl on
        ' a null or non-numeric field, from CDate on the server time or from a printer call jumps
        ' to the Catch. That skips the recordset closing further down.
        Try

            'DECLARAÇÃO DE VARIÁVEIS.
            Dim Cnpj_Cliente_Cup As String = ""
            ' Holds NR_CONTADOR_CUPOM_FISCAL as text. It is printed in the customer copy header
            ' and inside the control copy's declaration.
            Dim C_N_F As String = ""
            ' Customer code, printed ahead of the customer name as code-name on the customer copy.
            Dim Cod_Cliente_Cup As String = ""
            ' Customer name. It appears on the customer copy, in the control copy's declaration
            ' and again under the signature line.
            Dim Cliente_Principal_Cupom As String = ""
            ' Seller code and name are joined as code-name on both copies, with the name cut to 25
            ' characters.
            Dim Codigo_Vendedor As String = ""
            Dim Nome_Vendedor_Cupom As String = ""
            ' Starts as "0" but is overwritten from VL_TOTAL_CUPOM before any document text is
            ' built, so the starting value never reaches the paper.
            Dim VValor_Total_Cupom As String = "0"
            ' Server date and time are read once, before any lookup, so both date lines on the
            ' control copy show the same day.
            Dim Data_Hora_Movimento As String = Busca_DataHora_Servidor(4)
            ' First block of the control copy: the bordered title with the date, then the
            ' customer's declaration and the item column headings.
            Dim Documento_Comprovante_Entrega As String = ""
            ' Last block of the control copy: the total box, the seller, blank lines and the
            ' signature area.
            Dim Documento_Comprovante_Entrega_Final As String = ""
            ' Item text for the customer copy. Each item adds two lines, plus a third when the
            ' item is cancelled.
            Dim Itens_Cupom As String = ""
            ' Closing block of the customer copy: the bordered total followed by four blank lines.
            Dim Documento_Final As String = ""
            ' Opening block of the customer copy: title, coupon number, customer, document,
            ' address, city, seller and the item column headings.
            Dim Documento_Total As String = ""
            ' Item text for the control copy. It is built by a second pass over the same item
            ' recordset, so it matches Itens_Cupom line for line.
            Dim Documento_Comprovante_Entrega_Itens As String = ""
            ' City and state print together as city-state. For example, a city of Campinas with UF
            ' SP gives "CIDADE......: Campinas-SP".
            Dim Cidade_Cliente As String = ""
            Dim UF_Cliente As String = ""
            ' Comando is a String reused as the argument for different printer calls: a report
            ' name in one case and a number in others.
            Dim Comando As String = ""
            ' Delivery address. A null column is replaced by a fixed text before printing.
            Dim Endereco_Entrega_Cliente As String = ""

            ' This text stays on the status bar until a normal finish or the early exit for a
            ' cancelled coupon resets it. The Catch path leaves it in place.
            frm_Principal.st_Status.Text = "AGUARDE... PESQUISANDO DADOS DO LANÇAMENTO [CUPOM FISCAL]."

            'INICIANDO CONEXÕES COM AS TABELAS DO BANCO DE DADOS.
            Dim Rst_Itens_Cupom As New ADODB.Recordset
            ' Sale header recordset. It is opened, reopened for the duplicate case, and closed at
            ' the end or at the cancelled-coupon exit.
            Dim Rst_Pesq_Cupom_Fiscal As New ADODB.Recordset
            ' Both recordsets use the shared connection cnBanco, so they query whatever database
            ' that connection has open.
            Rst_Pesq_Cupom_Fiscal.ActiveConnection = cnBanco
            ' CursorLocation 3 is adUseClient in ADODB. A client-side cursor gives a real
            ' RecordCount and allows MoveFirst, and this method relies on both. The duplicate
            ' test compares RecordCount with 1, and the item recordset is walked twice by
            ' rewinding it.
            Rst_Pesq_Cupom_Fiscal.CursorLocation = 3
            ' The item recordset gets the same connection and cursor location. The rewinds with
            ' MoveFirst in the item loops depend on this.
            Rst_Itens_Cupom.ActiveConnection = cnBanco
            Rst_Itens_Cupom.CursorLocation = 3
            ' Restricao carries the SQL for the next Abrir_RecordSet call. It is emptied after
            ' every open, and the tests for an empty string decide whether a query runs at all.
            Dim Restricao As String = ""

            ' Inside this With a bare dot refers to the sale recordset, except within the nested
            ' With on the item recordset further down.
            With Rst_Pesq_Cupom_Fiscal
                ' With the default empty arguments neither IsNumeric test passes. Example:
                ' Cod_Lancamento "1520" with a serial of AB'1 gives "... WHERE CD_PDV = 1520 AND
                ' NR_SERIE = 'AB''1'".
                If IsNumeric(Cod_Lancamento) Then
                    ' The serial has its single quotes doubled so it stays inside the SQL
                    ' string literal. The launch code is placed unquoted and is only reached
                    ' when IsNumeric accepts it.
                    Restricao = "SELECT CD_CLIENTE, DS_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_ENDERECO_ENTIDADE_PDV, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, " &
                                "CD_VENDEDOR, DS_VENDEDOR, NR_CONTADOR_CUPOM_FISCAL, VL_TOTAL_CUPOM, CD_STATUS " &
                                "FROM DBO.SEL_PDV WHERE CD_PDV = " & Cod_Lancamento & " AND NR_SERIE = '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "'"

                ElseIf IsNumeric(Cod_Cupom) Then
                    ' Model 9 searches coupon numbers in NR_CUPOM_FISCAL, and every other
                    ' model searches NR_CONTADOR_CUPOM_FISCAL. The same choice is repeated in
                    ' the item queries and in the report formulas for models 9 and 11, so all
                    ' of them must change together.
                    Restricao = "SELECT CD_CLIENTE, DS_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_ENDERECO_ENTIDADE_PDV, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, " &
                                "CD_VENDEDOR, DS_VENDEDOR, NR_CONTADOR_CUPOM_FISCAL, VL_TOTAL_CUPOM, CD_STATUS " &
                                "FROM DBO.SEL_PDV WHERE " & IIf(Codigo_Modelo_Impressora = ModeloImpressora.Nfce, "NR_CUPOM_FISCAL", "NR_CONTADOR_CUPOM_FISCAL") & " = " & Cod_Cupom & " AND NR_SERIE = '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "'"
                End If

                ' When neither code is numeric, nothing is queried and no message is shown.
                If Trim(Restricao) <> "" Then

                    ' Opens the sale recordset with the query in Restricao. This method's name is
                    ' passed as the first argument here and in every later Abrir_RecordSet call in
                    ' this method.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Pesq_Cupom_Fiscal, Restricao)

                    ' Cleared so that the next non-empty test only sees a query built in the
                    ' duplicate branch.
                    Restricao = String.Empty

                    ' More than one sale shares this coupon number on this serial. The
                    ' operator picks one in a search form, and the lookup is repeated by
                    ' CD_PDV so that only the chosen sale is printed.
                    If .RecordCount > 1 Then

                        ' The box has only an OK button, so the search form always follows it.
                        MsgBox("EXISTEM MAIS QUE 01 CUPOM FISCAL COM O CÓDIGO INFORMADO!" & vbNewLine &
                               "UMA NOVA PESQUISA SERÁ DISPONIBILIZADA PARA SELECIONAR O CUPOM FISCAL.", vbExclamation + vbOKOnly, My.Application.Info.Title)

                        ' The searched coupon number reaches the search form through this
                        ' shared variable. CLng needs Cod_Cupom to hold a whole number at this
                        ' point.
                        Variaveis.Codigo_Pesquisado_Cupom_Duplicado = CLng(Cod_Cupom)

                        ' If the search form leaves Codigo_Pesquisado_Cupom_Duplicado as it was
                        ' set just above, the coupon number typed by the operator is read back and
                        ' used as a CD_PDV in the new query.
                        Centra_Pesquisa_Sem_Maximizar(frm_PesqComprovante_Entrega_Cupom_Duplicado)

                        ' The same shared variable is read back once the form call returns and
                        ' is used as a CD_PDV from here on. Because of that, the item query
                        ' below also filters by CD_PDV.
                        Cod_Lancamento = Codigo_Pesquisado_Cupom_Duplicado

                        ' Restricao is already empty here. When the value read back fails
                        ' IsNumeric, the next test fails too and nothing more runs in this branch.
                        If IsNumeric(Cod_Lancamento) Then
                            ' Same column list as the first query, now keyed only by the chosen
                            ' CD_PDV and the serial.
                            Restricao = "SELECT CD_CLIENTE, DS_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_ENDERECO_ENTIDADE_PDV, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, " &
                                        "CD_VENDEDOR, DS_VENDEDOR, NR_CONTADOR_CUPOM_FISCAL, VL_TOTAL_CUPOM, CD_STATUS " &
                                        "FROM DBO.SEL_PDV WHERE CD_PDV = " & Cod_Lancamento & " AND NR_SERIE = '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "'"
                        End If

                        If Trim(Restricao) <> "" Then

                            ' The recordset still holds the duplicate rows and must be closed
                            ' before it is reopened with the new query.
                            If .State = 1 Then .Close()

                            ' Second open of the same recordset object. Its RecordCount now
                            ' reflects the chosen sale, not the duplicates.
                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Pesq_Cupom_Fiscal, Restricao)

                            Restricao = String.Empty

                            ' An empty result goes to the Else below, which reports the sale as
                            ' not found.
                            If .RecordCount > 0 Then

                                ' Status 4 is treated as cancelled, as the message says. Only
                                ' the first returned row is checked. The sale recordset is
                                ' closed and Exit Sub leaves at once, so on this path
                                ' Grava_Demais_Documentos is not called.
                                If Rst_Pesq_Cupom_Fiscal.Fields("CD_STATUS").Value = 4 Then
                                    ' The number shown comes from the counter column even when the
                                    ' search used NR_CUPOM_FISCAL.
                                    MsgBox("O CUPOM FISCAL NÚMERO: " & .Fields("NR_CONTADOR_CUPOM_FISCAL").Value & vbNewLine &
                                           vbNewLine &
                                           " NÃO PODE SER IMPRESSO POIS ESTA CANCELADO NO SISTEMA!",
                                           vbExclamation + vbOKOnly,
                                           My.Application.Info.Title)

                                    ' Both labels are reset here because Exit Sub skips the reset
                                    ' at the end of the method.
                                    frm_Principal.st_Status.Text = "Pronto."
                                    frm_Principal.lbl_Produto.Text = "Pronto."

                                    ' The item recordset has not been opened yet on this path, so
                                    ' only the sale recordset needs closing before leaving.
                                    If .State = 1 Then .Close()
                                    Exit Sub
                                End If

                                ' Each sale row returned by the requery gets its own confirmation
                                ' box and its own print run.
                                While .EOF = False

                                    ' Any answer other than Yes, Cancel included, skips this
                                    ' row and moves on to the next one.
                                    If (MsgBox("CONFIRMA IMPRESSÃO DO COMPROVANTE DE ENTREGA?", vbQuestion + vbYesNoCancel, My.Application.Info.Title) = vbYes) Then

                                        ' The sale fields are copied into locals before the item
                                        ' query so the text blocks below can use them. Each goes
                                        ' through CStr, so numeric columns print in that
                                        ' conversion's default form.
                                        C_N_F = CStr(.Fields("NR_CONTADOR_CUPOM_FISCAL").Value)
                                        Cnpj_Cliente_Cup = CStr(.Fields("NR_CPFCNPJ_ENTIDADE").Value)
                                        Cod_Cliente_Cup = CStr(.Fields("CD_CLIENTE").Value)
                                        Cliente_Principal_Cupom = CStr(.Fields("DS_ENTIDADE").Value)
                                        ' A null address prints as "Não Informado". The other
                                        ' columns go straight through CStr, and CStr of a
                                        ' DBNull value raises an exception that ends in the
                                        ' Catch block below.
                                        If Not IsDBNull(.Fields("DS_ENDERECO_ENTIDADE_PDV").Value) Then
                                            Endereco_Entrega_Cliente = CStr(.Fields("DS_ENDERECO_ENTIDADE_PDV").Value)
                                        Else
                                            Endereco_Entrega_Cliente = "Não Informado"
                                        End If
                                        Codigo_Vendedor = CStr(.Fields("CD_VENDEDOR").Value)
                                        Nome_Vendedor_Cupom = CStr(.Fields("DS_VENDEDOR").Value)
                                        ' The item query also selects a column named
                                        ' VL_TOTAL_CUPOM, which is printed in each item's TOTAL
                                        ' column. This one comes from the header row and is the
                                        ' purchase total.
                                        VValor_Total_Cupom = CStr(.Fields("VL_TOTAL_CUPOM").Value)
                                        Cidade_Cliente = CStr(.Fields("DS_CIDADE_CLIENTE").Value)
                                        UF_Cliente = CStr(.Fields("DS_UF_CLIENTE").Value)

                                        ' From here to End With a bare dot means the item
                                        ' recordset. The .MoveNext after End With moves the sale
                                        ' recordset again.
                                        With Rst_Itens_Cupom
                                            ' The item recordset is reused for every confirmed
                                            ' row, so it is closed before each new query.
                                            If .State = 1 Then .Close()
                                            ' Filters by CD_PDV whenever a launch code is
                                            ' present, which is always the case after a
                                            ' duplicate selection.
                                            If IsNumeric(Cod_Lancamento) Then
                                                ' On this branch Cod_Lancamento already passed
                                                ' IsNumeric when the requery was built, so this
                                                ' CD_PDV query is the one used and the coupon query
                                                ' below is not reached.
                                                Restricao = "SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, DS_UNIDADE, VL_UNITARIO, VL_TOTAL_CUPOM, X_CANCELADO " &
                                                            "FROM DBO.SEL_PDV_ITENS WHERE CD_PDV = " & Cod_Lancamento & " AND NR_SERIE = '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "'"
                                            ElseIf IsNumeric(Cod_Cupom) Then
                                                ' Coupon-number filter for the items, using the same
                                                ' column choice as the header query.
                                                Restricao = "SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, DS_UNIDADE, VL_UNITARIO, VL_TOTAL_CUPOM, X_CANCELADO " &
                                                            "FROM DBO.SEL_PDV_ITENS WHERE " & IIf(Codigo_Modelo_Impressora = ModeloImpressora.Nfce, "NR_CUPOM_FISCAL", "NR_CONTADOR_CUPOM_FISCAL") & " = " & Cod_Cupom & " AND NR_SERIE = '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "'"
                                            End If

                                            ' Opens the item rows of the sale just confirmed.
                                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Itens_Cupom, Restricao)

                                            ' Emptied after the open, as after every other query
                                            ' in this method.
                                            Restricao = String.Empty

                                            ' A sale with no item rows prints nothing and shows
                                            ' no message.
                                            If .RecordCount > 0 Then

                                                'CUPOM FISCAL
                                                Documento_Total += "COMPROVANTE DE ENTREGA" + Chr(13) + Chr(10)
                                                ' Blank line between the title and the sale details.
                                                Documento_Total += Chr(13) + Chr(10)
                                                ' The printed coupon number always comes from
                                                ' NR_CONTADOR_CUPOM_FISCAL. This holds even on model
                                                ' 9, where the search used NR_CUPOM_FISCAL, so the
                                                ' number shown can differ from the one typed.
                                                Documento_Total += "CUPOM FISCAL: " + C_N_F + Chr(13) + Chr(10)
                                                ' Customer code and name joined by a hyphen. Code 35
                                                ' with name CLIENTE TESTE prints "CLIENTE.....:
                                                ' 35-CLIENTE TESTE".
                                                Documento_Total += "CLIENTE.....: " + Cod_Cliente_Cup + "-" + Cliente_Principal_Cupom + Chr(13) + Chr(10)
                                                ' CPF or CNPJ is printed exactly as stored, with no
                                                ' mask added here.
                                                Documento_Total += "CPF/CNPJ....: " + Cnpj_Cliente_Cup + Chr(13) + Chr(10)
                                                ' Prints either the stored address or the "Não
                                                ' Informado" replacement chosen above.
                                                Documento_Total += "ENDERECO....: " + Endereco_Entrega_Cliente + Chr(13) + Chr(10)
                                                Documento_Total += "CIDADE......: " + Cidade_Cliente + "-" + UF_Cliente + Chr(13) + Chr(10)
                                                ' The seller name is limited to 25 characters; a
                                                ' shorter name is printed whole.
                                                Documento_Total += "VENDEDOR....: " + Codigo_Vendedor + "-" + Mid(Nome_Vendedor_Cupom, 1, 25) + Chr(13) + Chr(10)
                                                ' Border lines are 48 characters wide, the width the
                                                ' control copy's title line is built to match.
                                                Documento_Total += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                                ' The column headings take two lines because each
                                                ' item prints its code and description on one line
                                                ' and its numbers on the next.
                                                Documento_Total += "PRODUTO   DESCRICAO" + Chr(13) + Chr(10)
                                                Documento_Total += "       QTDE    UN  VL.UNIT. TOTAL" + Chr(13) + Chr(10)
                                                Documento_Total += "+----------------------------------------------+" + Chr(13) + Chr(10)

                                                ' The item recordset is on its first row here
                                                ' because it was just opened.
                                                While .EOF = False

                                                    ' The material code is padded to eight digits, so
                                                    ' 1234 prints as 00001234. The description is cut to
                                                    ' its first 63 characters. CDbl needs CD_MATERIAL to
                                                    ' be numeric.
                                                    Itens_Cupom += Format(CDbl(.Fields("CD_MATERIAL").Value), "00000000") + "  " + Mid((CStr(.Fields("DS_MATERIAL").Value)), 1, 63) + Chr(13) + Chr(10)
                                                    ' Quantity keeps three decimals and group
                                                    ' separators. Unit price and line total use the
                                                    ' "Standard" format with two decimals, so 19.9
                                                    ' prints as 19.90. Separators follow the current
                                                    ' culture, so under pt-BR a quantity of 1234.5 reads
                                                    ' 1.234,500 and the price reads 19,90.
                                                    Itens_Cupom &= "       " & Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") & "  " & .Fields("DS_UNIDADE").Value & "  " & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") & "   " & Format(CDbl(.Fields("VL_TOTAL_CUPOM").Value), "Standard") & Chr(13) + Chr(10)

                                                    ' Cancelled items stay on the receipt with their
                                                    ' values, followed by a marker line; they are not
                                                    ' left out.
                                                    If .Fields("X_CANCELADO").Value = True Then
                                                        ' The marker follows the item's value line, so it
                                                        ' belongs to the item printed just above it.
                                                        Itens_Cupom += "  Item Cancelado" + Chr(13) + Chr(10)
                                                    End If

                                                    ' Without MoveNext the loop would never reach EOF.
                                                    .MoveNext()
                                                End While

                                                'CUPOM FISCAL
                                                Documento_Final += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                                ' The purchase total is the plain CStr of
                                                ' VL_TOTAL_CUPOM. It is not passed through Format
                                                ' like the item values, so its decimals appear as
                                                ' the field converts.
                                                Documento_Final += "TOTAL DA COMPRA R$: " + VValor_Total_Cupom + Chr(13) + Chr(10)
                                                ' Closing border of the total box.
                                                Documento_Final += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                                ' These four blank lines feed paper after the
                                                ' customer copy, before the cut or the control copy.
                                                Documento_Final += Chr(13) + Chr(10)
                                                Documento_Final += Chr(13) + Chr(10)
                                                Documento_Final += Chr(13) + Chr(10)
                                                Documento_Final += Chr(13) + Chr(10)

                                                'VIA DE CONTROLE
                                                Documento_Comprovante_Entrega += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                                ' The date is always 10 characters, so this line is
                                                ' 1 + 22 + 5 + 9 + 10 + 1 = 48 characters, the same
                                                ' width as the border lines. A longer label or date
                                                ' format would push the closing bar past the border.
                                                Documento_Comprovante_Entrega += "|COMPROVANTE DE ENTREGA     EMISSAO: " & Format(CDate(Data_Hora_Movimento), "dd/MM/yyyy") & "|" + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega += Chr(13) + Chr(10)
                                                ' The declaration uses the customer name and
                                                ' CPF/CNPJ with no length limit. Long values
                                                ' therefore make these lines wider than the
                                                ' 48-character borders.
                                                Documento_Comprovante_Entrega += "EU " & Cliente_Principal_Cupom & ", INSCRITO SOB O" + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega += "CPF/CNPJ: " & Cnpj_Cliente_Cup & " REALIZEI COMPRAS" + Chr(13) + Chr(10)
                                                ' The total here is the same unformatted text
                                                ' printed on the customer copy.
                                                Documento_Comprovante_Entrega += "NO VALOR TOTAL DE R$: " & VValor_Total_Cupom & " CONFORME O" + Chr(13) + Chr(10)
                                                ' Coupon number from NR_CONTADOR_CUPOM_FISCAL, the
                                                ' same value shown on the customer copy.
                                                Documento_Comprovante_Entrega += "CUPOM FISCAL NUMERO " & C_N_F + Chr(13) + Chr(10)
                                                ' The dd/MM/yyyy format gives a two-digit day and
                                                ' month and a four-digit year. CDate must be able to
                                                ' parse what Busca_DataHora_Servidor returned, or
                                                ' the Catch is reached.
                                                Documento_Comprovante_Entrega += "CONFIRMO A ENTREGA NA DATA DE:" & Format(CDate(Data_Hora_Movimento), "dd/MM/yyyy") + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega += "E RECONHECO QUE RECEBI COM TOTAL INTEGRIDADE, " + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega += "CONFORME OS PRODUTOS DESCRIMINADO(S) ABAIXO:" + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega += "PRODUTO   DESCRICAO" + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega += "       QTDE    UN  VL.UNIT. TOTAL" + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                                ' The first item loop left the recordset at EOF, and
                                                ' without this rewind the control copy would get no
                                                ' item lines. The rewind works because of the
                                                ' client-side cursor set above.
                                                .MoveFirst()

                                                ' Second pass over the item rows, producing text in
                                                ' the same layout as the first pass.
                                                While .EOF = False

                                                    ' Same layout as the customer copy's items: the code
                                                    ' padded to eight digits, two spaces, then the
                                                    ' description cut to 63 characters.
                                                    Documento_Comprovante_Entrega_Itens += Format(CDbl(.Fields("CD_MATERIAL").Value), "00000000") + "  " + Mid((CStr(.Fields("DS_MATERIAL").Value)), 1, 63) + Chr(13) + Chr(10)
                                                    ' Value line for the control copy. Quantity, unit
                                                    ' price and total use the same formats as on the
                                                    ' customer copy.
                                                    Documento_Comprovante_Entrega_Itens &= "       " & Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") & "  " & .Fields("DS_UNIDADE").Value & "  " & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") & "   " & Format(CDbl(.Fields("VL_TOTAL_CUPOM").Value), "Standard") & Chr(13) + Chr(10)

                                                    ' Cancelled items are marked on the control copy
                                                    ' too.
                                                    If .Fields("X_CANCELADO").Value = True Then
                                                        Documento_Comprovante_Entrega_Itens += "  Item Cancelado" + Chr(13) + Chr(10)
                                                    End If

                                                    ' This loop leaves the recordset at EOF. The
                                                    ' printing cases below call MoveFirst again before
                                                    ' sending text.
                                                    .MoveNext()
                                                End While

                                                ' The control copy ends with the seller, then a
                                                ' signature line with the customer's name and
                                                ' CPF/CNPJ under it.
                                                Documento_Comprovante_Entrega_Final += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                                ' The control copy repeats the purchase total in its
                                                ' own box.
                                                Documento_Comprovante_Entrega_Final += "TOTAL DA COMPRA R$: " & VValor_Total_Cupom & Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega_Final += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                                ' Seller shown under the total on the control copy,
                                                ' with the same 25-character cut as on the customer
                                                ' copy.
                                                Documento_Comprovante_Entrega_Final += "VENDEDOR....: " + Codigo_Vendedor + "-" + Mid(Nome_Vendedor_Cupom, 1, 25) + Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega_Final += Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega_Final += Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega_Final += "ASS:____________________________________________" + Chr(13) + Chr(10)
                                                ' The name and CPF/CNPJ under the signature line are
                                                ' the same values used in the declaration above.
                                                Documento_Comprovante_Entrega_Final += "CLIENTE.: " & Cliente_Principal_Cupom & Chr(13) + Chr(10)
                                                Documento_Comprovante_Entrega_Final += "CPF/CNPJ: " & Cnpj_Cliente_Cup & Chr(13) + Chr(10)
                                                ' Final blank line of the control copy.
                                                Documento_Comprovante_Entrega_Final += Chr(13) + Chr(10)

                                                ' The text documents are sent according to the
                                                ' configured printer model. Models 9 and 11 do not
                                                ' use them and print a report instead. A model code
                                                ' with no case here prints nothing and shows no
                                                ' message.
                                                Select Case Codigo_Modelo_Impressora

                                                    ' This case drives the printer through the
                                                    ' ImpressoraFiscal object from the imported
                                                    ' namespace rather than through module-level
                                                    ' functions.
                                                    Case ModeloImpressora.Pririro

                                                        ' A new ImpressoraFiscal is obtained from Construir
                                                        ' for each print run.
                                                        Dim ecf As ImpressoraFiscal = ImpressoraFiscal.Construir

                                                        ' Rewinds the item recordset. The printing below
                                                        ' uses only text that is already built, so the
                                                        ' position does not change what is printed.
                                                        .MoveFirst()

                                                        ' A managerial report still open from earlier is
                                                        ' closed first, so AbrirGerencial starts a new one
                                                        ' holding only this receipt.
                                                        If ecf.OperacaoNaoFiscal.Status.GerencialAberto Then
                                                            ecf.OperacaoNaoFiscal.Relatorio.Fechar()
                                                        End If
                                                        ' One managerial report holds both copies, and it is
                                                        ' closed only after the control copy.
                                                        ecf.OperacaoNaoFiscal.AbrirGerencial()
                                                        ' The customer copy is sent in three calls, in the
                                                        ' order header, items, closing block.
                                                        ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Total)
                                                        ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Itens_Cupom)
                                                        ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Final)

                                                        ' Comando is a String, so the number is passed as
                                                        ' "1".
                                                        Comando = 1
                                                        ' Here the cut goes through
                                                        ' eAcionarGuilhotina_ECF_Daruma, the same routine
                                                        ' the Daruma case uses. Its return is kept in
                                                        ' iRetorno but not tested.
                                                        iRetorno = eAcionarGuilhotina_ECF_Daruma(Comando)

                                                        'VIA DE CONTROLE
                                                        ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Comprovante_Entrega)
                                                        ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Comprovante_Entrega_Itens)
                                                        ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Comprovante_Entrega_Final)
                                                        ' Closes the report opened by AbrirGerencial, after
                                                        ' both copies.
                                                        ecf.OperacaoNaoFiscal.Relatorio.Fechar()

                                                    ' This case opens a report by name, prints both
                                                    ' copies into it and checks return codes only at the
                                                    ' end.
                                                    Case ModeloImpressora.Daruma

                                                        .MoveFirst()

                                                        Comando = "REL. GERENCIAL"
                                                        ' The managerial report is opened by name. Both
                                                        ' copies are printed inside it, with a paper cut
                                                        ' between them, and it is closed only after the
                                                        ' control copy.
                                                        iRetorno = iRGAbrir_ECF_Daruma(Comando)

                                                        ' Each print call overwrites iRetorno, and these
                                                        ' returns are not tested before the next call.
                                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Total)
                                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Itens_Cupom)
                                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Final)

                                                        ' Comando is a String, so the number is passed as
                                                        ' "1".
                                                        Comando = 1
                                                        ' The cut's return is also overwritten before any
                                                        ' test.
                                                        iRetorno = eAcionarGuilhotina_ECF_Daruma(Comando)

                                                        'VIA DE CONTROLE
                                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Comprovante_Entrega)
                                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Comprovante_Entrega_Itens)
                                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Comprovante_Entrega_Final)

                                                        ' At this test iRetorno holds only the return of the
                                                        ' last control-copy block. The value 1 is taken as
                                                        ' success.
                                                        If iRetorno <> 1 Then
                                                            ' Shows the return code. In this code
                                                            ' iRGFechar_ECF_Daruma follows in either case.
                                                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                                        End If

                                                        ' The report is closed whatever the print result
                                                        ' was, and the close has its own return check.
                                                        iRetorno = iRGFechar_ECF_Daruma()
                                                        If iRetorno <> 1 Then
                                                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                                        End If

                                                    ' Two models share this path. It sends each text
                                                    ' block as a TextoLivre parameter to the
                                                    ' ImprimeTexto command.
                                                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                                                        .MoveFirst()

                                                        ' Clears parameters left over from earlier commands,
                                                        ' so only NomeGerencial goes with AbreGerencial.
                                                        Call FiscNet_Limpa_Parametros()

                                                        'Nome do Relatório que será impresso
                                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                                                        ' Opens the managerial report named by the parameter
                                                        ' added just before.
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")

                                                        ' The printer return is read right after
                                                        ' AbreGerencial, before any text is sent; the
                                                        ' check also clears the parameters.
                                                        Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_IniciaDriver: AbreGerencial", True)

                                                        ' In this branch the first block follows the check
                                                        ' above directly, with no FiscNet_Limpa_Parametros
                                                        ' call between them.
                                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Total, 7)
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                        ' Parameters are cleared before each new text, so
                                                        ' only this block is sent as TextoLivre.
                                                        Call FiscNet_Limpa_Parametros()
                                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Itens_Cupom, 7)
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                        Call FiscNet_Limpa_Parametros()
                                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Final, 7)
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                        Call FiscNet_Limpa_Parametros()
                                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Comprovante_Entrega, 7)
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                        Call FiscNet_Limpa_Parametros()
                                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Comprovante_Entrega_Itens, 7)
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                        Call FiscNet_Limpa_Parametros()
                                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Comprovante_Entrega_Final, 7)
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                        ' Parameters are cleared once more before the return
                                                        ' check.
                                                        Call FiscNet_Limpa_Parametros()

                                                        ' In this branch the return is read once, after all
                                                        ' six ImprimeTexto calls, not after each one.
                                                        Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                        ' Closes the managerial report opened by
                                                        ' AbreGerencial above.
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")

                                                        ' Reads the return of EncerraDocumento.
                                                        Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                    ' This case opens a report, prints both copies with
                                                    ' a cut between them and closes it.
                                                    Case ModeloImpressora.Epson

                                                        .MoveFirst()

                                                        ' Comando is set to "1" as the argument for opening
                                                        ' the report.
                                                        Comando = "1"
                                                        iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Comando)
                                                        ' Epson calls return 0 on success, unlike the other
                                                        ' printer libraries here, which are tested against
                                                        ' 1.
                                                        If iRetorno <> 0 Then
                                                            Call Epson_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                                                        End If

                                                        ' The three customer-copy calls overwrite iRetorno
                                                        ' with no test between them.
                                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Total)
                                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Itens_Cupom)
                                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Final)

                                                        ' Paper cut between the customer copy and the
                                                        ' control copy.
                                                        iRetorno = EPSON_Impressora_Cortar_Papel()

                                                        'VIA DE CONTROLE
                                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Comprovante_Entrega)
                                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Comprovante_Entrega_Itens)
                                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Comprovante_Entrega_Final)

                                                        ' Only the return of the last control-copy call is
                                                        ' tested here.
                                                        If iRetorno <> 0 Then
                                                            Call Epson_Verifica_iRetorno_Impressora("GERA COMPROVANTE ENTREGA - EPSON_NaoFiscal_Imprimir_LinhaEX")
                                                        End If

                                                        ' Closes the report with True as its argument and
                                                        ' tests the return against 0.
                                                        iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                                                        If iRetorno <> 0 Then
                                                            Call Epson_Verifica_iRetorno_Impressora("GERA COMPROVANTE ENTREGA - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")
                                                        End If

                                                    ' This case opens a report, prints the six blocks
                                                    ' and closes it. Return values are compared with 1.
                                                    Case ModeloImpressora.ElginX5

                                                        .MoveFirst()

                                                        ' No cut is sent between the two copies on this
                                                        ' model, so they come out as one strip.
                                                        iRetorno = Elgin_AbreRelatorioGerencial()
                                                        If iRetorno <> 1 Then
                                                            Call Elgin_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Elgin_AbreRelatorioGerencial")
                                                        End If

                                                        ' The returns of the first five print calls are
                                                        ' overwritten before the test below.
                                                        iRetorno = Elgin_RelatorioGerencial(Documento_Total)
                                                        iRetorno = Elgin_RelatorioGerencial(Itens_Cupom)
                                                        iRetorno = Elgin_RelatorioGerencial(Documento_Final)

                                                        iRetorno = Elgin_RelatorioGerencial(Documento_Comprovante_Entrega)
                                                        iRetorno = Elgin_RelatorioGerencial(Documento_Comprovante_Entrega_Itens)
                                                        iRetorno = Elgin_RelatorioGerencial(Documento_Comprovante_Entrega_Final)

                                                        If iRetorno <> 1 Then
                                                            Call Elgin_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Elgin_RelatorioGerencial")
                                                        End If

                                                        ' The report is closed whatever the print result
                                                        ' was, and the close return is checked on its own.
                                                        iRetorno = Elgin_FechaRelatorioGerencial()
                                                        If iRetorno <> 1 Then
                                                            Call Elgin_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Elgin_FechaRelatorioGerencial")
                                                        End If

                                                    ' Same shape as the previous case, using the ECF_
                                                    ' functions: open, six blocks, close.
                                                    Case ModeloImpressora.Sweda

                                                        .MoveFirst()

                                                        ' No cut is sent between the two copies on this
                                                        ' model, so they come out as one strip.
                                                        iRetorno = ECF_AbreRelatorioGerencial()

                                                        ' The open's return is compared with 1 right away,
                                                        ' before any text is sent.
                                                        If iRetorno <> 1 Then
                                                            Call Sweda_Verifica_iRetorno_Impressora("Gera Carne - ECF_AbreRelatorioGerencial")
                                                        End If

                                                        ' Each block goes through
                                                        ' ECF_UsaRelatorioGerencialMFDTEF, and only the last
                                                        ' return is tested.
                                                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Total)
                                                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Itens_Cupom)
                                                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Final)

                                                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Comprovante_Entrega)
                                                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Comprovante_Entrega_Itens)
                                                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Comprovante_Entrega_Final)

                                                        If iRetorno <> 1 Then
                                                            Call Sweda_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - ECF_UsaRelatorioGerencialMFDTEF")
                                                        End If

                                                        iRetorno = ECF_FechaRelatorioGerencial()
                                                        If iRetorno <> 1 Then
                                                            Call Sweda_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - ECF_FechaRelatorioGerencial")
                                                        End If

                                                    ' These two models print a report file instead of
                                                    ' the text blocks built above, so those strings are
                                                    ' not used in this case.
                                                    Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe

                                                        ' Status text shown while the report prints. The end
                                                        ' of the method resets it to "Pronto.".
                                                        frm_Principal.st_Status.Text = "Aguarde... Imprimindo Relatório."

                                                        ' The print settings form opens first. frm_Chamou
                                                        ' and Ds_Formula_Relatorio are shared values, set
                                                        ' afterwards and just before Centra_Relatorio prints
                                                        ' rel_Comprovante_Entrega_PDV.lay.
                                                        Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

                                                        ' frm_Chamou is set to this fixed name before the
                                                        ' report runs, together with the formula below.
                                                        frm_Chamou = "frm_Comprovante_Entrega"
                                                        'IMPRESSÃO VINCULADO A PDV
                                                        If IsNumeric(Cod_Lancamento) Then
                                                            ' Crystal Reports selection formula with the same
                                                            ' filter as the SQL above. It uses CD_PDV when a
                                                            ' launch code was given, otherwise the coupon column
                                                            ' chosen by model, and always the ECF serial.
                                                            Ds_Formula_Relatorio = "{SEL_PDV.CD_PDV} = " & Cod_Lancamento & " AND {SEL_PDV.NR_SERIE} = '" & Nr_Fabricacao_ECF & "'"
                                                        ElseIf IsNumeric(Cod_Cupom) Then
                                                            ' Example: ModeloImpressora.Nfce with Cod_Cupom "57"
                                                            ' gives "{SEL_PDV.NR_CUPOM_FISCAL} = 57", followed
                                                            ' by the serial test. String.Format here only turns
                                                            ' the IIf result into text.
                                                            Ds_Formula_Relatorio = "{SEL_PDV." & String.Format("{0}", IIf(Codigo_Modelo_Impressora = ModeloImpressora.Nfce, "NR_CUPOM_FISCAL", "NR_CONTADOR_CUPOM_FISCAL")) & "} = " & Cod_Cupom & " AND {SEL_PDV.NR_SERIE} = '" & Nr_Fabricacao_ECF & "'"
                                                        End If

                                                        ' Runs rel_Comprovante_Entrega_PDV.lay with the
                                                        ' formula set above. The last two arguments are
                                                        ' passed as True and 0.
                                                        Centra_Relatorio("rel_Comprovante_Entrega_PDV.lay", "Comprovante Entrega.", "Comprovante Entrega", True, 0)

                                                    ' This case opens the report with a value from
                                                    ' Get_Relatorio, cuts the paper between the copies
                                                    ' and then closes the report.
                                                    Case ModeloImpressora.PririroUsb

                                                        .MoveFirst()

                                                        ' The "0" start value is replaced by the result of
                                                        ' Get_Relatorio on the next line.
                                                        Dim Com_Estilete As String = "0"

                                                        Com_Estilete = Get_Relatorio("REL. GERENCIAL")
                                                        ' Com_Estilete holds what Get_Relatorio returns for
                                                        ' the report name, and that value is passed on to
                                                        ' open the managerial report.
                                                        iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(Com_Estilete)
                                                        If iRetorno <> 1 Then
                                                            Call Pririro_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Pririro_FI_AbreRelatorioGerencialMFD", False)
                                                        End If

                                                        ' The three blocks of the customer copy. Their
                                                        ' returns are not tested.
                                                        iRetorno = Pririro_FI_RelatorioGerencial(Documento_Total)
                                                        iRetorno = Pririro_FI_RelatorioGerencial(Itens_Cupom)
                                                        iRetorno = Pririro_FI_RelatorioGerencial(Documento_Final)

                                                        ' Paper cut between the customer copy and the
                                                        ' control copy.
                                                        iRetorno = Pririro_FI_AcionaGuilhotinaMFD(0)

                                                        ' Control copy, printed after the cut.
                                                        iRetorno = Pririro_FI_RelatorioGerencial(Documento_Comprovante_Entrega)
                                                        iRetorno = Pririro_FI_RelatorioGerencial(Documento_Comprovante_Entrega_Itens)
                                                        iRetorno = Pririro_FI_RelatorioGerencial(Documento_Comprovante_Entrega_Final)

                                                        ' Tests only the return of the last block, as the
                                                        ' other cases do.
                                                        If iRetorno <> 1 Then
                                                            Call Pririro_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Pririro_FI_RelatorioGerencial", False)
                                                        End If

                                                        iRetorno = Pririro_FI_FechaRelatorioGerencial()
                                                        If iRetorno <> 1 Then
                                                            Call Pririro_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Pririro_FI_FechaRelatorioGerencial", False)
                                                        End If
                                                End Select
                                            End If
                                        End With
                                    End If

                                    ' Advances the sale recordset. With the inner With closed, the
                                    ' dot refers to Rst_Pesq_Cupom_Fiscal again.
                                    .MoveNext()
                                End While
                            Else
                                ' A failed lookup clears Cod_Lancamento, so the
                                ' Grava_Demais_Documentos test at the end sees a non-numeric
                                ' launch code.
                                If (IsNumeric(Cod_Lancamento) Or IsNumeric(Cod_Cupom)) Then
                                    ' On this path Cod_Lancamento passed IsNumeric when the
                                    ' requery was built, so this message always appears when the
                                    ' chosen sale is not found.
                                    MsgBox("Lançamento Não Localizado Para Emissão do Comprovante de Entrega!", vbCritical + vbOKOnly, My.Application.Info.Title)
                                    Cod_Lancamento = ""
                                    Cnpj_Cliente_Cup = ""
                                End If
                            End If
                        End If

                    ' Single match. This branch repeats the whole duplicate branch above,
                    ' building and printing the same documents with the same model cases, so a
                    ' change to the layout or to a printer case has to be made in both places.
                    ' The only difference is the confirmation box, which here offers Yes and
                    ' No without Cancel.
                    ElseIf .RecordCount > 0 Then

                        ' RecordCount is exactly 1 here, so this status check covers the only row.
                        If Rst_Pesq_Cupom_Fiscal.Fields("CD_STATUS").Value = 4 Then
                            MsgBox("O CUPOM FISCAL NÚMERO: " & .Fields("NR_CONTADOR_CUPOM_FISCAL").Value & vbNewLine &
                                   vbNewLine &
                                   " NÃO PODE SER IMPRESSO POIS ESTA CANCELADO NO SISTEMA!",
                                   vbExclamation + vbOKOnly,
                                   My.Application.Info.Title)

                            ' Reset before Exit Sub, which skips the reset at the end of the
                            ' method.
                            frm_Principal.st_Status.Text = "Pronto."
                            frm_Principal.lbl_Produto.Text = "Pronto."

                            ' The item recordset has not been opened on this branch yet, so only
                            ' the sale recordset is closed.
                            If .State = 1 Then .Close()
                            Exit Sub
                        End If

                        ' The loop body runs once, because this branch has exactly one row.
                        While .EOF = False

                            ' Answering No skips printing. The method still reaches the
                            ' Grava_Demais_Documentos test.
                            If (MsgBox("CONFIRMA IMPRESSÃO DO COMPROVANTE DE ENTREGA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes) Then

                                ' The sale fields are copied to locals exactly as in the duplicate
                                ' branch. A null in any of these columns except the address raises
                                ' in CStr.
                                C_N_F = CStr(.Fields("NR_CONTADOR_CUPOM_FISCAL").Value)
                                Cnpj_Cliente_Cup = CStr(.Fields("NR_CPFCNPJ_ENTIDADE").Value)
                                Cod_Cliente_Cup = CStr(.Fields("CD_CLIENTE").Value)
                                Cliente_Principal_Cupom = CStr(.Fields("DS_ENTIDADE").Value)
                                If Not IsDBNull(.Fields("DS_ENDERECO_ENTIDADE_PDV").Value) Then
                                    Endereco_Entrega_Cliente = CStr(.Fields("DS_ENDERECO_ENTIDADE_PDV").Value)
                                Else
                                    Endereco_Entrega_Cliente = "Não Informado"
                                End If
                                Codigo_Vendedor = CStr(.Fields("CD_VENDEDOR").Value)
                                Nome_Vendedor_Cupom = CStr(.Fields("DS_VENDEDOR").Value)
                                VValor_Total_Cupom = CStr(.Fields("VL_TOTAL_CUPOM").Value)
                                Cidade_Cliente = CStr(.Fields("DS_CIDADE_CLIENTE").Value)
                                UF_Cliente = CStr(.Fields("DS_UF_CLIENTE").Value)

                                With Rst_Itens_Cupom
                                    ' The item recordset is reused for every confirmed row, so
                                    ' it is closed before each new query.
                                    If .State = 1 Then .Close()
                                    ' Cod_Lancamento can still be empty here when the call gave
                                    ' only a coupon number. In that case the coupon query below is
                                    ' the one used.
                                    If IsNumeric(Cod_Lancamento) Then
                                        Restricao = "SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, DS_UNIDADE, VL_UNITARIO, VL_TOTAL_CUPOM, X_CANCELADO " &
                                                    "FROM DBO.SEL_PDV_ITENS WHERE CD_PDV = " & Cod_Lancamento & " AND NR_SERIE = '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "'"
                                    ElseIf IsNumeric(Cod_Cupom) Then
                                        ' Example: a model other than Nfce with Cod_Cupom "57"
                                        ' gives "... WHERE NR_CONTADOR_CUPOM_FISCAL = 57 AND
                                        ' NR_SERIE = ..." with the quoted serial.
                                        Restricao = "SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, DS_UNIDADE, VL_UNITARIO, VL_TOTAL_CUPOM, X_CANCELADO " &
                                                    "FROM DBO.SEL_PDV_ITENS WHERE " & IIf(Codigo_Modelo_Impressora = ModeloImpressora.Nfce, "NR_CUPOM_FISCAL", "NR_CONTADOR_CUPOM_FISCAL") & " = " & Cod_Cupom & " AND NR_SERIE = '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "'"
                                    End If

                                    ' Opens the items of the single matched sale.
                                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Itens_Cupom, Restricao)

                                    Restricao = String.Empty

                                    ' A sale with no item rows prints nothing and shows no
                                    ' message.
                                    If .RecordCount > 0 Then

                                        'CUPOM FISCAL
                                        Documento_Total += "COMPROVANTE DE ENTREGA" + Chr(13) + Chr(10)
                                        ' Same customer-copy header as in the duplicate branch,
                                        ' line for line.
                                        Documento_Total += Chr(13) + Chr(10)
                                        Documento_Total += "CUPOM FISCAL: " + C_N_F + Chr(13) + Chr(10)
                                        Documento_Total += "CLIENTE.....: " + Cod_Cliente_Cup + "-" + Cliente_Principal_Cupom + Chr(13) + Chr(10)
                                        Documento_Total += "CPF/CNPJ....: " + Cnpj_Cliente_Cup + Chr(13) + Chr(10)
                                        Documento_Total += "ENDERECO....: " + Endereco_Entrega_Cliente + Chr(13) + Chr(10)
                                        Documento_Total += "CIDADE......: " + Cidade_Cliente + "-" + UF_Cliente + Chr(13) + Chr(10)
                                        Documento_Total += "VENDEDOR....: " + Codigo_Vendedor + "-" + Mid(Nome_Vendedor_Cupom, 1, 25) + Chr(13) + Chr(10)
                                        Documento_Total += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                        Documento_Total += "PRODUTO   DESCRICAO" + Chr(13) + Chr(10)
                                        Documento_Total += "       QTDE    UN  VL.UNIT. TOTAL" + Chr(13) + Chr(10)
                                        Documento_Total += "+----------------------------------------------+" + Chr(13) + Chr(10)

                                        ' First pass over the items, for the customer copy.
                                        While .EOF = False

                                            Itens_Cupom += Format(CDbl(.Fields("CD_MATERIAL").Value), "00000000") + "  " + Mid((CStr(.Fields("DS_MATERIAL").Value)), 1, 63) + Chr(13) + Chr(10)
                                            Itens_Cupom &= "       " & Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") & "  " & .Fields("DS_UNIDADE").Value & "  " & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") & "   " & Format(CDbl(.Fields("VL_TOTAL_CUPOM").Value), "Standard") & Chr(13) + Chr(10)

                                            If .Fields("X_CANCELADO").Value = True Then
                                                Itens_Cupom += "  Item Cancelado" + Chr(13) + Chr(10)
                                            End If

                                            .MoveNext()
                                        End While

                                        'CUPOM FISCAL
                                        Documento_Final += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                        ' The total is printed as the plain text taken from
                                        ' VL_TOTAL_CUPOM.
                                        Documento_Final += "TOTAL DA COMPRA R$: " + VValor_Total_Cupom + Chr(13) + Chr(10)
                                        Documento_Final += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                        Documento_Final += Chr(13) + Chr(10)
                                        Documento_Final += Chr(13) + Chr(10)
                                        Documento_Final += Chr(13) + Chr(10)
                                        Documento_Final += Chr(13) + Chr(10)

                                        'VIA DE CONTROLE
                                        Documento_Comprovante_Entrega += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "|COMPROVANTE DE ENTREGA     EMISSAO: " & Format(CDate(Data_Hora_Movimento), "dd/MM/yyyy") & "|" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += Chr(13) + Chr(10)
                                        ' The declaration lines use the customer name, document,
                                        ' total and coupon number already read from the sale row.
                                        Documento_Comprovante_Entrega += "EU " & Cliente_Principal_Cupom & ", INSCRITO SOB O" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "CPF/CNPJ: " & Cnpj_Cliente_Cup & " REALIZEI COMPRAS" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "NO VALOR TOTAL DE R$: " & VValor_Total_Cupom & " CONFORME O" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "CUPOM FISCAL NUMERO " & C_N_F + Chr(13) + Chr(10)
                                        ' The delivery date is the server date read at the start,
                                        ' not a date from the sale row.
                                        Documento_Comprovante_Entrega += "CONFIRMO A ENTREGA NA DATA DE:" & Format(CDate(Data_Hora_Movimento), "dd/MM/yyyy") + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "E RECONHECO QUE RECEBI COM TOTAL INTEGRIDADE, " + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "CONFORME OS PRODUTOS DESCRIMINADO(S) ABAIXO:" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "PRODUTO   DESCRICAO" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "       QTDE    UN  VL.UNIT. TOTAL" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                        ' The first item loop left the recordset at EOF, and
                                        ' without this rewind the control copy would get no
                                        ' item lines.
                                        .MoveFirst()

                                        ' Item pass for the control copy, after the rewind above.
                                        While .EOF = False

                                            Documento_Comprovante_Entrega_Itens += Format(CDbl(.Fields("CD_MATERIAL").Value), "00000000") + "  " + Mid((CStr(.Fields("DS_MATERIAL").Value)), 1, 63) + Chr(13) + Chr(10)
                                            Documento_Comprovante_Entrega_Itens &= "       " & Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") & "  " & .Fields("DS_UNIDADE").Value & "  " & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") & "   " & Format(CDbl(.Fields("VL_TOTAL_CUPOM").Value), "Standard") & Chr(13) + Chr(10)

                                            If .Fields("X_CANCELADO").Value = True Then
                                                Documento_Comprovante_Entrega_Itens += "  Item Cancelado" + Chr(13) + Chr(10)
                                            End If

                                            .MoveNext()
                                        End While

                                        ' Closing block of the control copy, the same as in the
                                        ' duplicate branch.
                                        Documento_Comprovante_Entrega_Final += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega_Final += "TOTAL DA COMPRA R$: " & VValor_Total_Cupom & Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega_Final += "+----------------------------------------------+" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega_Final += "VENDEDOR....: " + Codigo_Vendedor + "-" + Mid(Nome_Vendedor_Cupom, 1, 25) + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega_Final += Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega_Final += Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega_Final += "ASS:____________________________________________" + Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega_Final += "CLIENTE.: " & Cliente_Principal_Cupom & Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega_Final += "CPF/CNPJ: " & Cnpj_Cliente_Cup & Chr(13) + Chr(10)
                                        Documento_Comprovante_Entrega_Final += Chr(13) + Chr(10)

                                        ' Printer dispatch for the single-match branch. Most cases
                                        ' match the duplicate branch, and the differences are
                                        ' noted per case.
                                        Select Case Codigo_Modelo_Impressora

                                            ' This case differs from the duplicate branch only in
                                            ' its cut call.
                                            Case ModeloImpressora.Pririro

                                                Dim ecf As ImpressoraFiscal = ImpressoraFiscal.Construir

                                                .MoveFirst()

                                                ' A managerial report still open from earlier is
                                                ' closed first, so AbrirGerencial starts a new one
                                                ' holding only this receipt.
                                                If ecf.OperacaoNaoFiscal.Status.GerencialAberto Then
                                                    ecf.OperacaoNaoFiscal.Relatorio.Fechar()
                                                End If
                                                ecf.OperacaoNaoFiscal.AbrirGerencial()
                                                ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Total)
                                                ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Itens_Cupom)
                                                ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Final)

                                                ' The cut here is sent with
                                                ' Pririro_FI_AcionaGuilhotinaMFD(0). The same case
                                                ' in the duplicate branch calls
                                                ' eAcionarGuilhotina_ECF_Daruma instead.
                                                iRetorno = Pririro_FI_AcionaGuilhotinaMFD(0)

                                                'VIA DE CONTROLE
                                                ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Comprovante_Entrega)
                                                ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Comprovante_Entrega_Itens)
                                                ecf.OperacaoNaoFiscal.Relatorio.Imprimir(Documento_Comprovante_Entrega_Final)
                                                ecf.OperacaoNaoFiscal.Relatorio.Fechar()

                                            ' Same open, print, cut, print, close sequence as in
                                            ' the duplicate branch.
                                            Case ModeloImpressora.Daruma

                                                .MoveFirst()

                                                Comando = "REL. GERENCIAL"
                                                iRetorno = iRGAbrir_ECF_Daruma(Comando)

                                                iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Total)
                                                iRetorno = iRGImprimirTexto_ECF_Daruma(Itens_Cupom)
                                                iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Final)

                                                Comando = 1
                                                iRetorno = eAcionarGuilhotina_ECF_Daruma(Comando)

                                                'VIA DE CONTROLE
                                                iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Comprovante_Entrega)
                                                iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Comprovante_Entrega_Itens)
                                                iRetorno = iRGImprimirTexto_ECF_Daruma(Documento_Comprovante_Entrega_Final)

                                                If iRetorno <> 1 Then
                                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                                End If

                                                iRetorno = iRGFechar_ECF_Daruma()
                                                If iRetorno <> 1 Then
                                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                                End If

                                            ' In this branch the return is checked after every
                                            ' ImprimeTexto, not once at the end.
                                            Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                                                .MoveFirst()

                                                Call FiscNet_Limpa_Parametros()

                                                'Nome do Relatório que será impresso
                                                DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                                                DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")

                                                ' The return of AbreGerencial is read before any
                                                ' text is sent.
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_IniciaDriver: AbreGerencial", True)

                                                ' Parameters are cleared before each new text, so
                                                ' only this block is sent as TextoLivre; here the
                                                ' printer return is read after every block.
                                                Call FiscNet_Limpa_Parametros()
                                                DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Total, 7)
                                                DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                Call FiscNet_Limpa_Parametros()
                                                DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Itens_Cupom, 7)
                                                DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                Call FiscNet_Limpa_Parametros()
                                                DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Final, 7)
                                                DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                Call FiscNet_Limpa_Parametros()
                                                DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Comprovante_Entrega, 7)
                                                DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                Call FiscNet_Limpa_Parametros()
                                                DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Comprovante_Entrega_Itens, 7)
                                                DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                Call FiscNet_Limpa_Parametros()
                                                DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Documento_Comprovante_Entrega_Final, 7)
                                                DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                ' Here the parameters are cleared before
                                                ' EncerraDocumento, and its return is read right
                                                ' after it.
                                                Call FiscNet_Limpa_Parametros()
                                                DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")

                                                Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_IniciaDriver: EncerraDocumento", True)

                                            ' Same steps as the duplicate branch's case for this
                                            ' model.
                                            Case ModeloImpressora.Epson

                                                .MoveFirst()

                                                Comando = "1"
                                                iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Comando)
                                                ' Epson calls return 0 on success, unlike the other
                                                ' printer libraries here, which are tested against
                                                ' 1.
                                                If iRetorno <> 0 Then
                                                    Call Epson_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                                                End If

                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Total)
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Itens_Cupom)
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Final)

                                                ' Paper cut between the customer copy and the
                                                ' control copy.
                                                iRetorno = EPSON_Impressora_Cortar_Papel()

                                                'VIA DE CONTROLE
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Comprovante_Entrega)
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Comprovante_Entrega_Itens)
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Documento_Comprovante_Entrega_Final)

                                                If iRetorno <> 0 Then
                                                    Call Epson_Verifica_iRetorno_Impressora("GERA COMPROVANTE ENTREGA - EPSON_NaoFiscal_Imprimir_LinhaEX")
                                                End If

                                                iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                                                If iRetorno <> 0 Then
                                                    Call Epson_Verifica_iRetorno_Impressora("GERA COMPROVANTE ENTREGA - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")
                                                End If

                                            ' Same steps as in the duplicate branch, with no cut
                                            ' between the copies.
                                            Case ModeloImpressora.ElginX5

                                                .MoveFirst()

                                                iRetorno = Elgin_AbreRelatorioGerencial()
                                                If iRetorno <> 1 Then
                                                    Call Elgin_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Elgin_AbreRelatorioGerencial")
                                                End If

                                                iRetorno = Elgin_RelatorioGerencial(Documento_Total)
                                                iRetorno = Elgin_RelatorioGerencial(Itens_Cupom)
                                                iRetorno = Elgin_RelatorioGerencial(Documento_Final)

                                                iRetorno = Elgin_RelatorioGerencial(Documento_Comprovante_Entrega)
                                                iRetorno = Elgin_RelatorioGerencial(Documento_Comprovante_Entrega_Itens)
                                                iRetorno = Elgin_RelatorioGerencial(Documento_Comprovante_Entrega_Final)

                                                If iRetorno <> 1 Then
                                                    Call Elgin_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Elgin_RelatorioGerencial")
                                                End If

                                                iRetorno = Elgin_FechaRelatorioGerencial()
                                                If iRetorno <> 1 Then
                                                    Call Elgin_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Elgin_FechaRelatorioGerencial")
                                                End If

                                            ' Same steps as the duplicate branch's case for this
                                            ' model, including its return checks.
                                            Case ModeloImpressora.Sweda

                                                .MoveFirst()

                                                iRetorno = ECF_AbreRelatorioGerencial()

                                                If iRetorno <> 1 Then
                                                    Call Sweda_Verifica_iRetorno_Impressora("Gera Carne - ECF_AbreRelatorioGerencial")
                                                End If

                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Total)
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Itens_Cupom)
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Final)

                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Comprovante_Entrega)
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Comprovante_Entrega_Itens)
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Documento_Comprovante_Entrega_Final)

                                                If iRetorno <> 1 Then
                                                    Call Sweda_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - ECF_UsaRelatorioGerencialMFDTEF")
                                                End If

                                                iRetorno = ECF_FechaRelatorioGerencial()
                                                If iRetorno <> 1 Then
                                                    Call Sweda_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - ECF_FechaRelatorioGerencial")
                                                End If

                                            ' Report-file path for these two models. The text
                                            ' blocks built above are not sent.
                                            Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe

                                                frm_Principal.st_Status.Text = "Aguarde... Imprimindo Relatório."

                                                ' As in the duplicate branch, the settings form
                                                ' opens before frm_Chamou and the formula are set.
                                                Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

                                                frm_Chamou = "frm_Comprovante_Entrega"
                                                'IMPRESSÃO VINCULADO A PDV
                                                If IsNumeric(Cod_Lancamento) Then
                                                    ' Crystal Reports selection formula with the same
                                                    ' filter as the SQL above. It uses CD_PDV when a
                                                    ' launch code was given, otherwise the coupon column
                                                    ' chosen by model, and always the ECF serial.
                                                    Ds_Formula_Relatorio = "{SEL_PDV.CD_PDV} = " & Cod_Lancamento & " AND {SEL_PDV.NR_SERIE} = '" & Nr_Fabricacao_ECF & "'"
                                                ElseIf IsNumeric(Cod_Cupom) Then
                                                    ' When the call gave only a coupon number, this
                                                    ' formula is the one used, keyed by the model's
                                                    ' coupon column.
                                                    Ds_Formula_Relatorio = "{SEL_PDV." & String.Format("{0}", IIf(Codigo_Modelo_Impressora = ModeloImpressora.Nfce, "NR_CUPOM_FISCAL", "NR_CONTADOR_CUPOM_FISCAL")) & "} = " & Cod_Cupom & " AND {SEL_PDV.NR_SERIE} = '" & Nr_Fabricacao_ECF & "'"
                                                End If

                                                Centra_Relatorio("rel_Comprovante_Entrega_PDV.lay", "Comprovante Entrega.", "Comprovante Entrega", True, 0)

                                            ' Same steps as the duplicate branch's case for this
                                            ' model.
                                            Case ModeloImpressora.PririroUsb

                                                .MoveFirst()

                                                Dim Com_Estilete As String = "0"

                                                Com_Estilete = Get_Relatorio("REL. GERENCIAL")
                                                iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(Com_Estilete)
                                                If iRetorno <> 1 Then
                                                    Call Pririro_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Pririro_FI_AbreRelatorioGerencialMFD", False)
                                                End If

                                                iRetorno = Pririro_FI_RelatorioGerencial(Documento_Total)
                                                iRetorno = Pririro_FI_RelatorioGerencial(Itens_Cupom)
                                                iRetorno = Pririro_FI_RelatorioGerencial(Documento_Final)

                                                ' Paper cut between the customer copy and the
                                                ' control copy.
                                                iRetorno = Pririro_FI_AcionaGuilhotinaMFD(0)

                                                iRetorno = Pririro_FI_RelatorioGerencial(Documento_Comprovante_Entrega)
                                                iRetorno = Pririro_FI_RelatorioGerencial(Documento_Comprovante_Entrega_Itens)
                                                iRetorno = Pririro_FI_RelatorioGerencial(Documento_Comprovante_Entrega_Final)

                                                If iRetorno <> 1 Then
                                                    Call Pririro_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Pririro_FI_RelatorioGerencial", False)
                                                End If

                                                iRetorno = Pririro_FI_FechaRelatorioGerencial()
                                                If iRetorno <> 1 Then
                                                    Call Pririro_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Pririro_FI_FechaRelatorioGerencial", False)
                                                End If
                                        End Select
                                    End If
                                End With
                            End If

                            ' Moves past the only row, which ends the loop.
                            .MoveNext()
                        End While
                    Else
                        ' A failed lookup clears Cod_Lancamento, so the
                        ' Grava_Demais_Documentos test at the end sees a non-numeric launch
                        ' code.
                        If (IsNumeric(Cod_Lancamento) Or IsNumeric(Cod_Cupom)) Then
                            ' This test always passes on this path, since a query was built only
                            ' when one of the codes was numeric.
                            MsgBox("Lançamento Não Localizado Para Emissão do Comprovante de Entrega!", vbCritical + vbOKOnly, My.Application.Info.Title)
                            Cod_Lancamento = ""
                            Cnpj_Cliente_Cup = ""
                        End If
                    End If
                End If
            End With

            ' Recordsets are closed only when open. A cancelled coupon closes the sale recordset
            ' and ends the method before this point.
            If Rst_Pesq_Cupom_Fiscal.State = 1 Then Rst_Pesq_Cupom_Fiscal.Close()
            ' The reference is dropped after Close so the ADODB object can be released.
            Rst_Pesq_Cupom_Fiscal = Nothing

            ' Stays closed when no row was confirmed, because it is opened only after a Yes.
            If Rst_Itens_Cupom.State = 1 Then Rst_Itens_Cupom.Close()
            Rst_Itens_Cupom = Nothing

            ' True unless both codes are numeric. A call with only one code, or a lookup that
            ' cleared Cod_Lancamento, therefore reaches Grava_Demais_Documentos. This also
            ' happens when the operator declined to print.
            If Not IsNumeric(Cod_Lancamento) Or Not IsNumeric(Cod_Cupom) Then
                ' Examples: a call with only Cod_Cupom "57" leaves Cod_Lancamento non-numeric, so
                ' this call runs. A call with "1520" and "57" skips it. After a duplicate
                ' selection both codes are numeric, so it is skipped unless the requery found
                ' nothing.
                frm_Principal.Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")
            End If

            ' On a normal end both the status and the product labels go back to "Pronto.".
            frm_Principal.st_Status.Text = "Pronto."
            frm_Principal.lbl_Produto.Text = "Pronto."
        Catch Ex As Exception
            ' Any exception in the lookup, formatting or printing ends here, with this
            ' method's name added. The "Pronto." lines are skipped on this path, so the status
            ' bar keeps the text set at the start.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

End Module
