' Creates the payable title for an incoming fiscal entry identified by its code. If a payable
' header already points to that entry, it returns True without writing anything. Otherwise it
' inserts the header from a view, reads the new header's launch code back using the same entry
' filter, and reads the payment form chosen on screen. It then copies each of the entry's
' instalments into the payable instalment table under that launch code. Between steps the status
' bar is updated and DoEvents is called, and any exception goes to Trata_Erros with a False
' result.
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "GG Gera Contas APagar"

#Region "Função Gera Contas a Pagar Nota Fiscal Entrada para Transferencia"
    ''' <summary>
    ''' Returns True both when a title already existed and when generation completes, and False only
    ''' when an exception reached the Catch.
    ''' </summary>
    Private Function Gera_Contas_APagar_NF_Entrada_Transferencia(Cod_Entrada As String) As Boolean
        Try
            Dim Cod_Lancamento_Titulo As Long
            Dim Recordset As New ADODB.Recordset
            Dim str_SQL As String = ""
            ' Val reads the leading numeric part of the text, so "123abc" gives 123 and
            ' non-numeric text gives 0; CLng then converts that to a Long.
            Dim Cod_Entrada_Numero As Long = CLng(Val(Cod_Entrada))

            With Recordset
                .ActiveConnection = ConexaoBd.CnBanco
                ' A value of 3 selects a client-side cursor, which lets RecordCount report the
                ' real number of rows used by the checks below.
                .CursorLocation = 3

                ' Filters on CD_ENTRADA_COMPRA, the column the header insert fills from the
                ' entry's CD_ENTRADA, so a repeated call for the same entry finds the header
                ' written earlier.
                str_SQL = "SELECT " &
                     "CD_LANCAMENTO " &
                     "FROM " &
                     "DBO.TBL_FINANCEIRO_TITULOS_APAGAR " &
                     "WHERE " _
                  & "CD_ENTRADA_COMPRA  = " & Cod_Entrada_Numero

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Recordset, str_SQL)
                str_SQL = String.Empty

                ' Returning True makes a repeated call look like success to the caller, and no
                ' second header or instalment set is written.
                If .RecordCount > 0 Then
                    .Close()
                    Recordset = Nothing
                    '~~~> Se for um título gerado em uma nota de entrada de compra, não duplicar a geração...
                    Return True
                End If

                frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho Titulos a Pagar."
                ' The insert that follows writes one header per row the view returns for this
                ' entry. It fixes the origin to 16 and stores the current user as both creator and
                ' updater, and maps DT_ENTRADA to DT_LANCAMENTO and VL_TOTAL to VL_TITULO.
                System.Windows.Forms.Application.DoEvents()
                'Gerar Cabeçalho Titulos APagar
                ConexaoBd.CnBanco.Execute("INSERT INTO dbo.TBL_FINANCEIRO_TITULOS_APAGAR(CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_HISTORICO,               CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_ENTRADA_COMPRA, CD_ORIGEM_DADOS,     CD_USUARIO,             CD_USUARIOAT,       CD_PORTADOR, DT_EMISSAO, DT_LANCAMENTO, NR_PARCELAS, DS_OBS, NR_DOCUMENTO, VL_TITULO, DS_ESPECIE) SELECT " &
                    vbTab & "    " & vbTab & vbTab & "       " & vbTab & vbTab & "           CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_HISTORICO_CP_AUTOMATICO, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_ENTRADA,        16,              " & Codigo_Usuario & ", " & Codigo_Usuario & ", CD_PORTADOR, DT_EMISSAO, DT_ENTRADA,    NR_PARCELAS, DS_OBS, NR_DOCUMENTO, VL_TOTAL,  DS_ESPECIE FROM DBO.SEL_GERA_TITULOS_APAGAR_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = " & Cod_Entrada_Numero)
                .Close()
                Recordset = Nothing
            End With

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código Gerado pelo Cabeçalho."
            System.Windows.Forms.Application.DoEvents()
            '~~~> Pesquisar o Código Gerado no cabeçalho do Que pagar.
            Dim Recordset_CxPagar As New ADODB.Recordset
            With Recordset_CxPagar
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = 3

                ' The header is found again by entry code rather than by a returned identity; if
                ' several headers match, only the first row's CD_LANCAMENTO is used.
                str_SQL = "SELECT " &
                        "CD_LANCAMENTO " &
                        "FROM " &
                        "DBO.TBL_FINANCEIRO_TITULOS_APAGAR " &
                        "WHERE " _
                     & "CD_ENTRADA_COMPRA  = " & Cod_Entrada_Numero

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Recordset_CxPagar, str_SQL)
                str_SQL = String.Empty

                ' If the view held no row for this entry, no header was inserted, so no
                ' instalments are written.
                If .RecordCount = 0 Then
                    Cod_Lancamento_Titulo = 0
                    .Close()
                    ' Throwing sends control to the Catch, so the caller receives False with a
                    ' message naming the entry.
                    Throw New System.Exception("Cabeçalho do título a pagar não gerado para a entrada " & Cod_Entrada_Numero & ".")
                Else
                    ' This launch code becomes the foreign key of every instalment row inserted
                    ' below.
                    Cod_Lancamento_Titulo = CLng(.Fields("CD_LANCAMENTO").Value)
                End If
                .Close()
            End With
            Recordset_CxPagar = Nothing

            Dim rstForma As New ADODB.Recordset
            frm_Principal.st_Status.Text = "Aguarde... Verificando Forma de Pagamento."
            System.Windows.Forms.Application.DoEvents()
            With rstForma
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = 3

                ' The payment form comes from txt_FrPagto on this form, not from the entry; empty
                ' text becomes 0 through Val.
                str_SQL = "SELECT " &
                        "X_ENTRADA_PERCENTUAL, X_DESCONTA_RETENCAO_PARCELAS " &
                        "FROM " &
                        "DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " &
                        "WHERE " _
                     & "(" &
                           "CD_FORMA_PAGAMENTO" &
                           " = " &
                           CLng(Val(txt_FrPagto.Text)) &
                     ")"

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rstForma, str_SQL)
                str_SQL = String.Empty

                If .RecordCount > 0 Then
                    Dim Deduzi_Juros_Antecipado As Boolean
                    ' CBool raises an exception on a DBNull flag, which the Catch turns into a
                    ' False result.
                    Deduzi_Juros_Antecipado = CBool(.Fields("X_DESCONTA_RETENCAO_PARCELAS").Value)
                End If
                .Close()
            End With
            rstForma = Nothing

            '~~~> PArcelas do Titulo
            frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas do Titulos a Pagar."
            System.Windows.Forms.Application.DoEvents()
            Dim Recordset_Parcelas As New ADODB.Recordset
            With Recordset_Parcelas
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = 3

                ' With no ORDER BY, rows are written in the order the server returns them, and
                ' NR_PARCELA carries the numbering.
                str_SQL = "SELECT " &
                     "CD_ENTRADA, " &
                     "NR_PARCELA, DT_VENCIMENTO, DT_ACEITE_BOLETO, VL_PARCELA " &
                     "FROM " &
                     "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS " &
                     "WHERE " _
                  & "CD_ENTRADA  = " & Cod_Entrada_Numero

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Recordset_Parcelas, str_SQL)
                str_SQL = String.Empty

                If .RecordCount > 0 Then
                    Dim Str_Data_TX_Repasse As String = "NULL"

                    While Not .EOF
                        ' The literal is reset on every row, so an instalment with no acceptance
                        ' date never inherits the previous row's date.
                        If IsDBNull(.Fields("DT_ACEITE_BOLETO").Value) Then
                            Str_Data_TX_Repasse = "NULL"
                        Else
                            ' The date is formatted as yyyy-MM-dd and passed through CONVERT with
                            ' style 102, so the SQL text does not depend on the local date format.
                            Str_Data_TX_Repasse = "CONVERT(DATETIME, '" & Format(CDate(.Fields("DT_ACEITE_BOLETO").Value), "yyyy-MM-dd") & "', 102)"
                        End If
                        ' Values are concatenated into SQL text. Replace turns a comma decimal
                        ' separator into a dot, so 1234,56 under a comma-decimal culture becomes
                        ' 1234.56.
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS( " &
                                                 "   CD_LANCAMENTO, " &
                                                 "           NR_PARCELA, " &
                                                 "                        DT_ACEITE_BOLETO, " &
                                                 "        CD_USUARIO, " &
                                                 "            CD_USUARIOAT, " &
                                                 "                                             DT_VENCIMENTO, " &
                                                 "                                                                                             VL_PARCELA) VALUES " _
                                              & "                                               (" & Cod_Lancamento_Titulo & " , " &
                                                                        .Fields("NR_PARCELA").Value & ", " &
                                                                        Str_Data_TX_Repasse & ", " &
                                             Codigo_Usuario & ", " &
                                             Codigo_Usuario & ", CONVERT(DATETIME, " & "'" & Format(CDate(.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "'" & ", 102), " &
                                             Replace(CStr(.Fields("VL_PARCELA").Value), ",", ".") & ")")
                        ' Without MoveNext the loop would never reach EOF and would keep inserting
                        ' the same instalment.
                        .MoveNext()
                    End While
                End If
                .Close()
            End With
            Recordset_Parcelas = Nothing

            frm_Principal.st_Status.Text = "Pronto. Titulos Gerados com Sucesso."

            Cod_Lancamento_Titulo = Nothing
            Return True

        Catch ex As System.Exception
            ' The message is extended with the current method's name before it is passed to
            ' Trata_Erros together with the form name.
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
            Return False
        End Try
    End Function
#End Region

#End Region

End Class
