' Builds and prints the end-of-day report for the logged-in operator on the current printer.
' Gera_Relatorio_Operador reads the server date. It queries the payment-method table twice and the
' other-documents table once, and keeps the running amounts as numeric strings. The results go
' into nine fixed-width text sections, and every line in them is 48 characters wide. The sections
' are sent in one fixed order to the printer driver that Variaveis.Codigo_Modelo_Impressora
' selects, or appended to the shared direct-print buffer for the Nfce and SatCfe models. An "RG"
' entry is then recorded, and any exception goes to Trata_Erros instead.
Imports System.Drawing.Printing
Imports BemaFiscal
Imports nMivorio.Tools.DataTable
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Entities

Partial Module Procedures

    ''' <summary>
    ''' Takes no arguments and returns nothing. Everything it reads comes from shared state:
    ''' Variaveis.Codigo_Usuario, Variaveis.Cd_Impressora, Variaveis.Codigo_Modelo_Impressora,
    ''' ConexaoBd.CnBanco and frm_Principal. It also writes to shared state: Variaveis.Vl_Acrescimo,
    ''' Variaveis.iRetorno and the status bar. The work runs in three steps: query and total, format
    ''' the sections, then print through one driver branch.
    ''' </summary>
    Public Sub Gera_Relatorio_Operador()

        '======> Controle de Erros <===================
        Try
            Dim sRelatorios As String = ""
            ' DataBo sets the date filter of all three queries and the DATA line. CDate must be
            ' able to parse it, or the first CDate call throws and the Catch runs before anything
            ' is printed.
            Dim DataBo As String = Funcoes.Busca_DataHora_Servidor(4)
            ' HoraBo is only shown on the HORARIO line. It is parsed with CDate and reformatted as
            ' HH:mm:ss.
            Dim HoraBo As String = Funcoes.Busca_DataHora_Servidor(3)
            ' Every amount is held as a string and goes through CDbl/CStr on each update. Both
            ' conversions follow the current culture, so each value must stay parseable in that
            ' culture between steps.
            Dim Vl_VlSubTotal As String = "0"
            Dim Vl_VlTotalSuprimento As String = "0"
            Dim Vl_VlTotalSangria As String = "0"
            Dim Vl_VlGerenciais As String = "0"
            Dim Vl_Troco As String = "0"
            Dim Vl_Cancelamentos As String = "0"
            Dim Vl_Vendas_Brutas As String = "0"
            Dim Vl_Descontos As String = "0"
            Dim Vl_Vendas_Liquidas As String = "0"
            Dim Vl_Tot_Cupom As String = "0"
            Dim Vl_Tot_FormaPagamento As String = "0"

            ' RecordTS is later aliased as recordSetVendas, and both names are used for the same
            ' sales result set.
            Dim RecordTS As New ADODB.Recordset
            Dim SqlTS As String = ""

            ' Keeps at most the first nine characters of the user code, then pads the number to
            ' nine digits. For example, 42 becomes "000000042" and 1234567890 becomes "123456789".
            ' A non-numeric code makes CDbl throw.
            sRelatorios = Mid(CStr(Variaveis.Codigo_Usuario), 1, 9)
            sRelatorios = Format(CDbl(sRelatorios), "000000000")

            ' Sets the same zeros again as at declaration. Every accumulator below adds onto these
            ' values.
            Vl_VlSubTotal = "0"
            Vl_VlTotalSuprimento = "0"
            Vl_VlTotalSangria = "0"
            Vl_VlGerenciais = "0"
            Vl_Troco = "0"
            Vl_Cancelamentos = "0"
            Vl_Vendas_Brutas = "0"
            Vl_Descontos = "0"
            Vl_Vendas_Liquidas = "0"
            Vl_Tot_Cupom = "0"
            Vl_Tot_FormaPagamento = "0"

            ' These are the report sections. They are printed in the order sb, sb2, sb3, sb4, sb5,
            ' sb6, sb7, sb9, sb10, and each is sent as one driver call. If there are no sales,
            ' sb3, sb4 and sb5 stay empty but are still sent.
            Dim sb As String = String.Empty
            Dim sb2 As String = String.Empty
            Dim sb3 As String = String.Empty
            Dim sb4 As String = String.Empty
            Dim sb5 As String = String.Empty
            Dim sb6 As String = String.Empty
            Dim sb7 As String = String.Empty
            Dim sb9 As String = String.Empty
            Dim sb10 As String = String.Empty

            'Relatório de Suprimentos e Sangrias
            sb &= "+----------------------------------------------+" & vbNewLine
            ' The border and title lines are 48 characters, and every data line below is built to
            ' the same width.
            sb &= "|           RELATORIO DE OPERADOR(A)           |" & vbNewLine
            sb &= "+----------------------------------------------+" & vbNewLine

            ' The label "|OPERADOR(A).....: " takes 19 characters. Mid cuts the value to 28 and
            ' {0,-28} pads it on the right to exactly 28, so with the closing "|" the line is 48
            ' wide.
            sb &= "|OPERADOR(A).....: " &
                  String.Format("{0,-28}",
                                Mid(sRelatorios, 1, 28)) &
                  "|" & vbNewLine

            ' The operator name is taken from the main form's status-bar text, not from the
            ' database. Names longer than 28 characters are cut.
            sb2 &= "|NOME OPERADOR(A): " &
                   String.Format("{0,-28}",
                                 Mid(frm_Principal.st_Usuario.Text,
                                     1, 28)) &
                   "|" & vbNewLine

            sb2 &= "|DATA............: " &
                   String.Format("{0,-28}",
                                 Mid(Format(CDate(DataBo), "dd/MM/yyyy"),
                                     1, 28)) &
                   "|" & vbNewLine

            sb2 &= "|HORARIO.........: " &
                   String.Format("{0,-28}",
                                 Mid(Format(CDate(HoraBo), "HH:mm:ss"),
                                     1, 28)) &
                   "|" & vbNewLine

            sb2 &= "+----------------------------------------------+" & vbNewLine

            ' Both variables refer to the same recordset object. Moving, rewinding or closing
            ' through either name affects the other.
            Dim recordSetVendas As ADODB.Recordset = RecordTS
            recordSetVendas.ActiveConnection = ConexaoBd.CnBanco
            ' A client-side cursor lets RecordCount report the real row count. It also allows the
            ' MoveFirst rewind before the second pass over the sales rows.
            recordSetVendas.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Returns one row per payment method for this date, origin 'RV', user and printer.
            ' Note the aliases: SUM(VL_LANCAMENTO) is returned as VL_TOTAL_CUPOM, and
            ' SUM(VL_TOTAL_CUPOM) as VL_TOTAL_VENDA_CUPOM. The user and printer codes are put into
            ' the text unquoted, so they must be numeric.
            SqlTS = "SELECT SUM(VL_TROCO) AS VL_TROCO, SUM(VL_DESCONTO) AS VL_DESCONTO, SUM(VL_CANCELAMENTO) AS VL_CANCELAMENTO, SUM(VL_LANCAMENTO) " &
                    "AS VL_TOTAL_CUPOM, SUM(VL_TOTAL_CUPOM) AS VL_TOTAL_VENDA_CUPOM, SUM(VL_ACRESCIMO) AS VL_ACRESCIMO, DS_FORMA_PAGAMENTO AS DS_FORMA_PAGAMENTO_ECF " &
                    "FROM dbo.SRE_TMP_PDV_MEIOS_DE_PAGAMENTO " &
                    " WHERE (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(DataBo), "yyyy-MM-dd") &
                    "', 102) AND CONVERT(DATETIME, '" & Format(CDate(DataBo), "yyyy-MM-dd") & "', 102)) AND (DS_ORIGEM = 'RV') " &
                    "AND (CD_USUARIO = " & Variaveis.Codigo_Usuario & ") AND (CD_IMPRESSORA = " & Variaveis.Cd_Impressora &
                    ") GROUP BY DS_FORMA_PAGAMENTO"

            ' The current method name is passed along with the recordset and the SQL text.
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", RecordTS,
            SqlTS)

            ' Cleared so the next query is built from an empty string.
            SqlTS = String.Empty

            ' If there are sales rows, this branch totals them, prints the sales and payment
            ' sections, and reads supplies and withdrawals. The Else branch reads only supplies
            ' and withdrawals, so the subtotal stays 0 there.
            If recordSetVendas.RecordCount > 0 Then
                ' These four values are summed over every payment-method group in the loop
                ' below. If a group's sum is NULL, CDbl throws. Control then goes to the
                ' Catch, and nothing is printed or recorded.
                ' This overwrites the shared Variaveis.Vl_Acrescimo. In the no-sales branch
                ' the value is left as it was.
                Variaveis.Vl_Acrescimo = CStr(0)

                While Not recordSetVendas.EOF

                    ' Each payment-method row adds its group sums to the totals. For example,
                    ' DINHEIRO has sale 100, cancellation 10 and discount 5, and CARTAO has 50, 0
                    ' and 0. After the loop the gross is 150, cancellations are 10 and discounts
                    ' are 5.
                    Vl_Cancelamentos = CStr(CDbl(Vl_Cancelamentos) + CDbl(recordSetVendas.Fields("VL_CANCELAMENTO").Value))
                    Vl_Descontos = CStr(CDbl(Vl_Descontos) + CDbl(recordSetVendas.Fields("VL_DESCONTO").Value))
                    Vl_Troco = CStr(CDbl(Vl_Troco) + CDbl(recordSetVendas.Fields("VL_TROCO").Value))
                    Variaveis.Vl_Acrescimo = CStr(CDbl(Variaveis.Vl_Acrescimo) + CDbl(recordSetVendas.Fields("VL_ACRESCIMO").Value))

                    Vl_Vendas_Brutas = CStr(CDbl(Vl_Vendas_Brutas) + CDbl(recordSetVendas.Fields("VL_TOTAL_VENDA_CUPOM").Value))
                    ' Vl_Tot_Cupom accumulates the same column as Vl_Vendas_Brutas, so both end
                    ' with the same value.
                    Vl_Tot_Cupom = CStr(CDbl(Vl_Tot_Cupom) + CDbl(recordSetVendas.Fields("VL_TOTAL_VENDA_CUPOM").Value))

                    recordSetVendas.MoveNext()

                End While

                ' Net sale is the total minus cancellations and discounts. With the example above
                ' it is 150 - 10 - 5 = 135. The surcharge total is printed but not added here.
                Vl_Vendas_Liquidas = CStr(CDbl(Vl_Tot_Cupom) - CDbl(Vl_Cancelamentos) - CDbl(Vl_Descontos))

                ' The label is 20 characters wide, so the amount field is 27. The "#,##0.00"
                ' format gives values like 1,234.50 with the culture's separators, and Mid cuts
                ' anything longer than the field.
                sb3 &= "|VENDA BRUTA......: " &
                       String.Format("{0,-27}",
                                     Mid(Format(CDbl(Vl_Vendas_Brutas),
                                                "#,##0.00"), 1, 27)) &
                       "|" & vbNewLine

                sb3 &= "+----------------------------------------------+" & vbNewLine

                sb3 &= "|(-)CANCELAMENTOS.: " &
                       String.Format("{0,-27}",
                                     Mid(Format(CDbl(Vl_Cancelamentos),
                                                "#,##0.00"), 1, 27)) &
                       "|" & vbNewLine

                sb3 &= "|(-)DESCONTOS.....: " &
                       String.Format("{0,-27}",
                                     Mid(Format(CDbl(Vl_Descontos),
                                                "#,##0.00"), 1, 27)) &
                       "|" & vbNewLine

                ' Shows the shared Variaveis.Vl_Acrescimo, which the loop above just rebuilt.
                sb3 &= "|(+)ACRESCIMOS....: " &
                       String.Format("{0,-27}",
                                     Mid(Format(CDbl(Variaveis.Vl_Acrescimo),
                                                "#,##0.00"), 1, 27)) &
                       "|" & vbNewLine

                sb4 &= "|(=)VENDA LIQUIDA.: " &
                       String.Format("{0,-27}",
                                     Mid(Format(CDbl(Vl_Vendas_Liquidas),
                                                "#,##0.00"), 1, 27)) &
                       "|" & vbNewLine

                sb4 &= "+----------------------------------------------+" & vbNewLine
                ' The VALORES RECEBIDOS heading is followed by a blank line, then one line per
                ' payment method in sb5.
                sb4 &= "|VALORES RECEBIDOS:                            |" & vbNewLine

                sb4 &= vbNewLine

                ' Rewinds the shared recordset after the first loop left it at EOF. Without this,
                ' the second loop would not run and sb5 would stay empty.
                RecordTS.MoveFirst()

                While Not recordSetVendas.EOF

                    ' Amount received for one method is its summed VL_LANCAMENTO (aliased
                    ' VL_TOTAL_CUPOM) minus its cancellations. For example, 120 - 10 gives 110.
                    Vl_Tot_FormaPagamento = CStr(CDbl(recordSetVendas.Fields("VL_TOTAL_CUPOM").Value) -
                                                 CDbl(recordSetVendas.Fields("VL_CANCELAMENTO").Value))

                    ' Each payment line is "|", the method name cut and padded to 21, ": ", the
                    ' amount cut and padded to 23, and "|", which is 48 characters. A NULL method
                    ' name makes CStr throw.
                    sb5 &= "|" & String.Format("{0,-21}",
                                               Mid(CStr(recordSetVendas.Fields(
                                                   "DS_FORMA_PAGAMENTO_ECF").Value),
                                                   1, 21)) & ": " &
                           String.Format("{0,-23}",
                                         Mid(Format(CDbl(Vl_Tot_FormaPagamento),
                                                    "#,##0.00"), 1, 23)) &
                           "|" & vbNewLine

                    ' Adds up the sale totals again into Vl_VlSubTotal. After the loop it equals
                    ' Vl_Tot_Cupom, and the line after the branch reduces it to the net figure.
                    Vl_VlSubTotal = CStr(CDbl(Vl_VlSubTotal) + CDbl(recordSetVendas.Fields("VL_TOTAL_VENDA_CUPOM").Value))

                    ' The next row computes its own value before using it.
                    Vl_Tot_FormaPagamento = "0"

                    recordSetVendas.MoveNext()

                End While 'Fim While

                'Fundo de Carro Menos Sangria
                Dim rs_DemaisDocumentos As New ADODB.Recordset

                With rs_DemaisDocumentos

                    'verificar to total suprimento e sangria
                    rs_DemaisDocumentos.ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor is used here too, so RecordCount can be tested before
                    ' looping.
                    rs_DemaisDocumentos.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Closes the recordset if it is already open, so that it can be reopened for
                    ' the query below.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If

                    ' Sums VL_TOTAL per document type for this date, origin 'CN', user and
                    ' printer, limited to SUPRIMENTO and SANGRIA. This table filters on DT_FINAL,
                    ' not DT_LANCAMENTO.
                    SqlTS = "SELECT  SUM(VL_TOTAL) AS VL_TOTAL_SUPRIMENTO_SANGRIA, DS_TIPO_DOCUMENTO " &
                            "FROM dbo.TMP_PDV_DEMAIS_DOCUMENTOS " &
                            " WHERE (DT_FINAL BETWEEN CONVERT(DATETIME, '" & Format(CDate(DataBo),
                                                                                    "yyyy-MM-dd") &
                            "', 102) AND CONVERT(DATETIME, '" & Format(CDate(DataBo), "yyyy-MM-dd") &
                            "', 102)) AND (DS_ORIGEM = 'CN') " &
                            "AND (DS_TIPO_DOCUMENTO = 'SUPRIMENTO' OR DS_TIPO_DOCUMENTO = 'SANGRIA') " &
                            "AND (CD_USUARIO = " & Variaveis.Codigo_Usuario & ") " &
                            "AND (CD_IMPRESSORA = " & Variaveis.Cd_Impressora & ") " &
                            "GROUP BY DS_TIPO_DOCUMENTO"
                    ' Same call pattern as the sales query, using the documents recordset.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rs_DemaisDocumentos, SqlTS)

                    SqlTS = String.Empty

                    ' If no rows come back, supply and withdrawal stay 0.
                    If rs_DemaisDocumentos.RecordCount > 0 Then

                        While Not .EOF

                            ' Rows with a NULL document type are skipped. A NULL sum on a typed
                            ' row would make CDbl throw.
                            If Not IsDBNull(.Fields("DS_TIPO_DOCUMENTO").Value) Then

                                ' The type is trimmed before the comparison, so padded values from
                                ' the column still match. Types other than these two are ignored.
                                If Trim(CStr(.Fields("DS_TIPO_DOCUMENTO").Value)) = "SUPRIMENTO" Then

                                    Vl_VlTotalSuprimento =
                                        CStr(CDbl(Vl_VlTotalSuprimento) +
                                             CDbl(.Fields("VL_TOTAL_SUPRIMENTO_SANGRIA").Value))

                                ElseIf Trim(CStr(.Fields("DS_TIPO_DOCUMENTO").Value)) = "SANGRIA" Then

                                    ' GROUP BY gives at most one SANGRIA row. Adding instead of
                                    ' assigning still works if more than one arrives.
                                    Vl_VlTotalSangria =
                                        CStr(CDbl(Vl_VlTotalSangria) +
                                             CDbl(.Fields("VL_TOTAL_SUPRIMENTO_SANGRIA").Value))
                                End If
                            End If

                            .MoveNext()

                        End While
                    End If

                End With

                ' Closed and released here. Only RecordTS stays open until the end of the method.
                rs_DemaisDocumentos.Close()
                rs_DemaisDocumentos = Nothing

            Else

                'verificar to total suprimento e sangria
                Dim rs_DemaisDocumentos As New ADODB.Recordset

                ' This is the same supply and withdrawal read as in the sales branch, for days
                ' without sales. Any change to that query or loop has to be made in both places.
                With rs_DemaisDocumentos

                    ' A client-side cursor is needed for the RecordCount test that follows.
                    rs_DemaisDocumentos.ActiveConnection = ConexaoBd.CnBanco
                    rs_DemaisDocumentos.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Closes the recordset before reopening, as in the sales branch.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If

                    ' Uses the same filters and grouping as the documents query in the sales
                    ' branch.
                    SqlTS = "SELECT  SUM(VL_TOTAL) AS VL_TOTAL_SUPRIMENTO_SANGRIA, DS_TIPO_DOCUMENTO" &
                            " FROM dbo.TMP_PDV_DEMAIS_DOCUMENTOS WHERE (DT_FINAL BETWEEN CONVERT(DATETIME, '" &
                            Format(CDate(DataBo), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" &
                            Format(CDate(DataBo), "yyyy-MM-dd") & "', 102)) AND (DS_ORIGEM = 'CN') " &
                            "AND (DS_TIPO_DOCUMENTO = 'SUPRIMENTO' OR DS_TIPO_DOCUMENTO = 'SANGRIA') " &
                            "AND (CD_USUARIO = " & Variaveis.Codigo_Usuario & ") " &
                            "AND (CD_IMPRESSORA = " & Variaveis.Cd_Impressora & ") GROUP BY DS_TIPO_DOCUMENTO"

                    ' Opens the documents query with the same call pattern as the sales branch.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rs_DemaisDocumentos, SqlTS)

                    ' Cleared before the next query is built.
                    SqlTS = String.Empty

                    ' If nothing comes back, both totals stay 0 and the cash balance is 0.
                    If rs_DemaisDocumentos.RecordCount > 0 Then

                        While Not .EOF

                            ' Rows with a NULL type are skipped here as well.
                            If Not IsDBNull(.Fields("DS_TIPO_DOCUMENTO").Value) Then

                                ' The trimmed type decides which total receives the row's sum.
                                If Trim(CStr(.Fields("DS_TIPO_DOCUMENTO").Value)) = "SUPRIMENTO" Then

                                    Vl_VlTotalSuprimento =
                                        CStr(CDbl(Vl_VlTotalSuprimento) +
                                             CDbl(.Fields("VL_TOTAL_SUPRIMENTO_SANGRIA").Value))

                                ElseIf Trim(CStr(.Fields("DS_TIPO_DOCUMENTO").Value)) = "SANGRIA" Then

                                    ' Adds up the withdrawal sum in the same way as the sales
                                    ' branch.
                                    Vl_VlTotalSangria =
                                        CStr(CDbl(Vl_VlTotalSangria) +
                                             CDbl(.Fields("VL_TOTAL_SUPRIMENTO_SANGRIA").Value))

                                End If

                            End If

                            ' Moves to the next document-type row.
                            .MoveNext()

                        End While

                    End If

                End With

                ' Closes the documents recordset used in the no-sales branch.
                rs_DemaisDocumentos.Close()
                rs_DemaisDocumentos = Nothing

            End If

            ' Turns the gross subtotal into the net amount. With sales, this matches
            ' Vl_Vendas_Liquidas (150 - 10 - 5 = 135). Without sales it stays 0.
            Vl_VlSubTotal = CStr(CDbl(Vl_VlSubTotal) - CDbl(Vl_Cancelamentos) - CDbl(Vl_Descontos))
            ' Cash balance is net sales plus supplies minus withdrawals. For example, 135 + 200 -
            ' 50 = 285. Change (troco) is printed on its own line but not subtracted here.
            Vl_VlGerenciais = CStr(CDbl(Vl_VlSubTotal) + CDbl(Vl_VlTotalSuprimento) - CDbl(Vl_VlTotalSangria))

            sb6 &= "+----------------------------------------------+" & vbNewLine
            ' The label "|SOMA PARCIAL ==>" is 17 characters, so the field is 30 and the line is
            ' 48.
            sb6 &= "|SOMA PARCIAL ==>" &
                   String.Format("{0,-30}",
                                 Mid(Format(CDbl(Vl_VlSubTotal),
                                            "#,##0.00"), 1, 30)) &
                   "|" & vbNewLine

            sb6 &= "+----------------------------------------------+" & vbNewLine

            sb6 &= "|(+)SUPRIMENTOS: " &
                   String.Format("{0,-30}",
                                 Mid(Format(CDbl(Vl_VlTotalSuprimento),
                                            "#,##0.00"), 1, 30)) &
                   "|" & vbNewLine

            ' Shows the change total gathered from the sales rows. It is 0 when there were no
            ' sales.
            sb6 &= "|(-)TROCO......: " & String.Format("{0,-30}",
                                                       Mid(Format(CDbl(Vl_Troco),
                                                                  "#,##0.00"), 1, 30)) &
                   "|" & vbNewLine

            sb7 &= "|(-)SANGRIAS...: " & String.Format("{0,-30}",
                                                       Mid(Format(CDbl(Vl_VlTotalSangria),
                                                                  "#,##0.00"), 1, 30)) &
                   "|" & vbNewLine

            sb7 &= "+----------------------------------------------+" & vbNewLine

            ' The label is 19 characters, so the field is 28 and the line stays 48 wide.
            sb7 &= "|(=) SOMA GERAL ==>" & String.Format("{0,-28}",
                                                         Mid(Format(CDbl(Vl_VlGerenciais),
                                                                    "#,##0.00"), 1, 28)) &
                   "|" & vbNewLine

            sb7 &= "+----------------------------------------------+" & vbNewLine

            ' SALDOS EM CAIXA heads sb9, which lists one balance per payment method.
            sb7 &= "|SALDOS EM CAIXA                               |" & vbNewLine

            sb7 &= vbNewLine

            ' Runs a third query on the sales table. It is independent of the earlier branch, so
            ' sb9 is filled even on days without sales rows.
            Dim Rs_somatoria As New ADODB.Recordset

            With Rs_somatoria

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Same filters and grouping as the first sales query, but it only selects the
                ' launch total, the method name and the cancellations.
                SqlTS = "SELECT  SUM(VL_LANCAMENTO) AS VL_TOTAL_CUPOM, DS_FORMA_PAGAMENTO AS DS_FORMA_PAGAMENTO_ECF, SUM(VL_CANCELAMENTO) AS VL_CANCELAMENTO " &
                        "FROM dbo.SRE_TMP_PDV_MEIOS_DE_PAGAMENTO " &
                        " WHERE (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(DataBo),
                                                                                     "yyyy-MM-dd") &
                        "', 102) AND CONVERT(DATETIME, '" & Format(CDate(DataBo), "yyyy-MM-dd") &
                        "', 102)) AND (DS_ORIGEM = 'RV') " &
                        "AND (CD_USUARIO = " & Variaveis.Codigo_Usuario & ") " &
                        "AND (CD_IMPRESSORA = " & Variaveis.Cd_Impressora & ") " &
                        "GROUP BY DS_FORMA_PAGAMENTO"
                ' Opens the per-method balance query with the same call pattern.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rs_somatoria, SqlTS)

                SqlTS = String.Empty

                ' If there are no rows, sb9 stays empty.
                If .RecordCount > 0 Then
                    While Not .EOF
                        ' Balance per method is launch total minus cancellations, the same figure
                        ' as in sb5.
                        Vl_Tot_FormaPagamento = CStr(CDbl(.Fields("VL_TOTAL_CUPOM").Value) - CDbl(.Fields("VL_CANCELAMENTO").Value))

                        ' Uses the same 21/23 column layout as the payment lines in sb5.
                        sb9 &= "|" & String.Format("{0,-21}", Mid(CStr(.Fields("DS_FORMA_PAGAMENTO_ECF").Value), 1, 21)) & ": " &
                               String.Format("{0,-23}", Mid(Format(CDbl(Vl_Tot_FormaPagamento), "#,##0.00"), 1, 23)) & "|" & vbNewLine

                        ' Vl_VlSubTotal keeps growing here, after sb6 has already been built from
                        ' its earlier value.
                        Vl_VlSubTotal = CStr(CDbl(Vl_VlSubTotal) + CDbl(.Fields("VL_TOTAL_CUPOM").Value))
                        Vl_Tot_FormaPagamento = "0"
                        .MoveNext()
                    End While
                End If

                ' The per-method recordset is closed inside its With block after the loop.
                Rs_somatoria.Close()
                Rs_somatoria = Nothing

            End With

            sb10 &= "+----------------------------------------------+" & vbNewLine

            ' The supply total is printed as the cash fund. The label is 16 characters, so the
            ' field is 31.
            sb10 &= "|FUNDO DE CAIXA:" & String.Format("{0,-31}", Mid(Format(CDbl(Vl_VlTotalSuprimento), "#,##0.00"), 1, 31)) & "|" & vbNewLine
            sb10 &= "+----------------------------------------------+" & vbNewLine
            ' Repeats the SOMA GERAL value from sb7 in a 32-character field, after a 14-character
            ' label.
            sb10 &= "|SOMA GERAL ==>" & String.Format("{0,-32}", Mid(Format(CDbl(Vl_VlGerenciais), "#,##0.00"), 1, 32)) & "|" & vbNewLine
            sb10 &= "+----------------------------------------------+" & vbNewLine

            ' Closes the sales recordset, which also closes recordSetVendas because they are the
            ' same object. In the no-sales branch this is the only place it is closed.
            RecordTS.Close()
            RecordTS = Nothing
            recordSetVendas = Nothing

            'Imprime de Acordo com a Impressora Configurada
            Select Case Variaveis.Codigo_Modelo_Impressora

                ' This branch works through the object returned by Construir rather than through
                ' return codes.
                Case ModeloImpressora.Pririro

                    Dim oImpressora As Pririro.Fiscal.ECF.ImpressoraFiscal = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()

                    ' A management report already open on the device is closed first, so
                    ' AbrirGerencial starts a new one.
                    If oImpressora.OperacaoNaoFiscal.Status.GerencialAberto Then
                        oImpressora.OperacaoNaoFiscal.Relatorio.Fechar()
                    End If

                    oImpressora.OperacaoNaoFiscal.AbrirGerencial()
                    ' Sends each section as one block of text.
                    oImpressora.OperacaoNaoFiscal.Relatorio.Imprimir(sb)
                    oImpressora.OperacaoNaoFiscal.Relatorio.Imprimir(sb2)
                    oImpressora.OperacaoNaoFiscal.Relatorio.Imprimir(sb3)
                    oImpressora.OperacaoNaoFiscal.Relatorio.Imprimir(sb4)
                    oImpressora.OperacaoNaoFiscal.Relatorio.Imprimir(sb5)
                    oImpressora.OperacaoNaoFiscal.Relatorio.Imprimir(sb6)
                    oImpressora.OperacaoNaoFiscal.Relatorio.Imprimir(sb7)
                    oImpressora.OperacaoNaoFiscal.Relatorio.Imprimir(sb9)
                    oImpressora.OperacaoNaoFiscal.Relatorio.Imprimir(sb10)
                    ' Closes the report after the last section.
                    oImpressora.OperacaoNaoFiscal.Relatorio.Fechar()

                Case ModeloImpressora.Daruma

                    ' Success is 1. A failure is shown, but the sends still go ahead.
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGAbrir_ECF_Daruma("REL. GERENCIAL")
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    ' Each send overwrites iRetorno, so only the sb10 result is tested below.
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(sb)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(sb2)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(sb3)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(sb4)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(sb5)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(sb6)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(sb7)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(sb9)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(sb10)

                    ' Checks only the return of the last send, the sb10 section.
                    If Variaveis.iRetorno <> 1 Then

                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    End If

                    ' The close call is checked on its own return.
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGFechar_ECF_Daruma()

                    If Not Variaveis.iRetorno = 1 Then

                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    End If

                ' Two models share this branch. Each command is built from named parameters and
                ' run by name, and each run is followed by a return check.
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                    'Limpa os parametros anteriores
                    Urano_ECF.FiscNet_Limpa_Parametros()

                    ' The report name is added as a parameter before AbreGerencial. The parameter
                    ' list is cleared once, before this.
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                    ' AbreGerencial opens the management report using the name parameter just
                    ' added.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AbreGerencial")
                    ' The label text goes to the checker for its messages. The same label prefix
                    ' is used for every step in this branch.
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": AbreGerencial", True)

                    'Imprime a Linha com os dados
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", sb, 7)
                    ' Each section is added as a TextoLivre parameter right before its
                    ' ImprimeTexto command.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    ' Each ImprimeTexto is checked on its own, unlike the branches that only check
                    ' the last send.
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": ImprimeTexto", True)

                    'Imprime a Linha com os dados
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", sb2, 7)
                    ' Sends sb2 with the same add-parameter and execute pattern.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": ImprimeTexto", True)

                    'Imprime a Linha com os dados
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", sb3, 7)
                    ' Sends sb3, which is empty on days without sales but is still sent.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": ImprimeTexto", True)

                    'Imprime a Linha com os dados
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", sb4, 7)
                    ' Sends sb4 with the same pattern.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": ImprimeTexto", True)

                    'Imprime a Linha com os dados
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", sb5, 7)
                    ' Sends sb5 with the same pattern.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": ImprimeTexto", True)

                    'Imprime a Linha com os dados
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", sb6, 7)
                    ' Sends sb6 with the same pattern.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": ImprimeTexto", True)

                    'Imprime a Linha com os dados
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", sb7, 7)
                    ' Sends sb7 with the same pattern.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": ImprimeTexto", True)

                    'Imprime a Linha com os dados
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", sb9, 7)
                    ' Sends sb9 with the same pattern.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": ImprimeTexto", True)

                    'Imprime a Linha com os dados
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", sb10, 7)
                    ' Sends sb10, the last section.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": ImprimeTexto", True)

                    ' EncerraDocumento closes the management report.
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "EncerraDocumento")
                    ' The close command is checked like each send before it.
                    Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Urano_ECF.DLLG2_IniciaDriver) & ": EncerraDocumento", True)

                ' In this branch success is 0, not 1. The "1" passed to the open call is sent as
                ' given.
                Case ModeloImpressora.Epson
                    ' Invocação da função
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Abrir_Relatorio_Gerencial("1")

                    ' A failed open goes to the checker, and the sends still follow.
                    If Variaveis.iRetorno <> 0 Then

                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Epson_ECF.EPSON_NaoFiscal_Abrir_Relatorio_Gerencial))

                    End If

                    ' Each section is sent as one call, and each call overwrites iRetorno.
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(sb)
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(sb2)
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(sb3)
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(sb4)
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(sb5)
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(sb6)
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(sb7)
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(sb9)
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(sb10)

                    ' Only the last send's return (sb10) is checked against 0.
                    If Variaveis.iRetorno <> 0 Then

                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX))

                    End If

                    ' True is passed to the close call as given. Its return is checked against 0.
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)

                    If Not Variaveis.iRetorno = 0 Then

                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Epson_ECF.EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL))

                    End If

                ' In this branch success is 1.
                Case ModeloImpressora.ElginX5
                    ' Invocação da função
                    Variaveis.iRetorno = Elgin_ECF.Elgin_AbreRelatorioGerencial()

                    ' A failed open is reported, and the sends still follow.
                    If Variaveis.iRetorno <> 1 Then

                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Elgin_ECF.Elgin_AbreRelatorioGerencial))

                    End If

                    ' Each section is sent as one call. iRetorno keeps only the last result.
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(sb)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(sb2)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(sb3)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(sb4)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(sb5)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(sb6)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(sb7)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(sb9)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(sb10)

                    ' Checks the return of the sb10 send only.
                    If Variaveis.iRetorno <> 1 Then

                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Elgin_ECF.Elgin_RelatorioGerencial))

                    End If

                    'FINALIZA RELATORIO GERENCIAL
                    Variaveis.iRetorno = Elgin_ECF.Elgin_FechaRelatorioGerencial()


                    ' The close call is checked on its own.
                    If Variaveis.iRetorno <> 1 Then

                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Elgin_ECF.Elgin_FechaRelatorioGerencial))

                    End If

                ' This branch uses the ECF_ECF calls, and success is 1.
                Case ModeloImpressora.Sweda
                    ' Invocação da função
                    Variaveis.iRetorno = ECF_ECF.ECF_AbreRelatorioGerencial()

                    ' A failed open is reported, and the sends still follow.
                    If Variaveis.iRetorno <> 1 Then

                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(ECF_ECF.ECF_AbreRelatorioGerencial))

                    End If

                    ' Each section goes through the MFD/TEF management-report call, one call per
                    ' section.
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(sb)
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(sb2)
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(sb3)
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(sb4)
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(sb5)
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(sb6)
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(sb7)
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(sb9)
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(sb10)

                    ' Checks only the return of the last send.
                    If Variaveis.iRetorno <> 1 Then

                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF))

                    End If

                    ' Invocação da função
                    Variaveis.iRetorno = ECF_ECF.ECF_FechaRelatorioGerencial()

                    ' The close call is checked on its own.
                    If Not Variaveis.iRetorno = 1 Then

                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(ECF_ECF.ECF_FechaRelatorioGerencial))

                    End If

                ' These two models send nothing to a fiscal device. The text goes into the shared
                ' Variaveis.sbImprimir_Direto builder, and Imprimir_Direto prints it.
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe

                    'Mostra mensagem de Espera
                    frm_Principal.st_Status.Text = "Aguarde... Imprimindo Sangria."

                    ' Append adds after whatever the shared builder already holds.
                    Variaveis.sbImprimir_Direto.Append(sb)
                    Variaveis.sbImprimir_Direto.Append(sb2)
                    Variaveis.sbImprimir_Direto.Append(sb3)
                    Variaveis.sbImprimir_Direto.Append(sb4)
                    Variaveis.sbImprimir_Direto.Append(sb5)
                    Variaveis.sbImprimir_Direto.Append(sb6)
                    Variaveis.sbImprimir_Direto.Append(sb7)
                    Variaveis.sbImprimir_Direto.Append(sb9)
                    Variaveis.sbImprimir_Direto.Append(sb10)

                    ' Runs only after all nine sections have been appended.
                    Imprimir_Direto()

                Case ModeloImpressora.PririroUsb

                    ' The value passed to the open call comes from Funcoes.Get_Relatorio, looked
                    ' up by the report title.
                    Dim sRelatorio As String = "0"
                    sRelatorio = Funcoes.Get_Relatorio("REL. GERENCIAL")


                    ' Invocação da função
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AbreRelatorioGerencialMFD(sRelatorio)

                    ' The Pririro calls in this branch return 1 on success.
                    If Variaveis.iRetorno <> 1 Then

                        ' False is passed to the checker here. The other checker calls in this
                        ' method pass True, where they pass a second argument at all.
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Pririro_ECF.Pririro_FI_AbreRelatorioGerencialMFD), False)

                    End If

                    ' Each section is sent as one call, and only the last result stays in
                    ' iRetorno.
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(sb)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(sb2)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(sb3)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(sb4)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(sb5)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(sb6)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(sb7)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(sb9)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(sb10)

                    ' Checks only the return of the sb10 send.
                    If Variaveis.iRetorno <> 1 Then

                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Pririro_ECF.Pririro_FI_RelatorioGerencial), False)

                    End If

                    ' Invocação da função
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_FechaRelatorioGerencial()

                    ' The close call is checked on its own.
                    If Variaveis.iRetorno <> 1 Then

                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - " & NameOf(Pririro_ECF.Pririro_FI_FechaRelatorioGerencial), False)

                    End If

            End Select

            ' Records an "RG" document once printing is done. An exception earlier in the method
            ' skips this.
            frm_Principal.Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")


            '======> Controle de Erros <===================
        Catch ex As Exception

            ' Every failure in the method ends here: a date that won't parse, a NULL sum, a query
            ' or a driver call. The message and method name go to Trata_Erros, and nothing is
            ' rethrown. If a step fails after a report was opened, its close call in this method
            ' is skipped.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            '=============================================
        End Try

    End Sub


End Module
