' For a numeric entry code and an origin code from 0 to 3, reads the tax-rule columns of each item
' of a purchase invoice, billing note, issued note or order. It keeps only items that have at
' least one rule and calls Regra_Calculo_Impostos once per such item, passing the same code and
' origin. Before each phase it updates the main form's status text and pumps the message loop. Any
' exception is passed to Trata_Erros along with the method name.
Partial Module Funcoes

    Public Sub Verifica_Regra_Impostos(ByVal Cod_Lancamento As String, ByVal Nr_Origem As Long)
        ' A non-numeric code skips all work silently, and the check also lets the code be placed
        ' into the SQL unquoted as a number.
        If IsNumeric(Cod_Lancamento) Then
            Dim rsRegras As New ADODB.Recordset
            Try
                Dim SQL_Regras As String = ""

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens - Regra Impostos Rateio."
                Application.DoEvents()
                With rsRegras
                    '  Is objeto de rs com a conexao e propriedade do recordset 
                    .ActiveConnection = Variaveis.CnBanco
                    ' The client-side cursor (3) gives a real RecordCount and lets Filter work
                    ' locally on the fetched rows.
                    .CursorLocation = 3
                    If .State = 1 Then .Close()
                    ' Any origin outside 0 to 3 leaves SQL_Regras empty, so Open throws and
                    ' control goes to the Catch.
                    Select Case Nr_Origem
                        Case 0
                            SQL_Regras = "SELECT CD_ITEM, DS_REGRA_BASE_IPI, DS_REGRA_VALOR_IPI, DS_REGRA_BASE_ICMS, DS_REGRA_BASE_ICMSST, DS_REGRA_VALOR_ICMS, DS_REGRA_VALOR_ICMSST " &
                                         "FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA    = " & Cod_Lancamento
                        Case 1
                            SQL_Regras = "SELECT CD_ITEM, DS_REGRA_BASE_IPI, DS_REGRA_VALOR_IPI, DS_REGRA_BASE_ICMS, DS_REGRA_BASE_ICMSST, DS_REGRA_VALOR_ICMS, DS_REGRA_VALOR_ICMSST " &
                                         "FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS          WHERE CD_LANCAMENTO = " & Cod_Lancamento
                        Case 2
                            SQL_Regras = "SELECT CD_ITEM, DS_REGRA_BASE_IPI, DS_REGRA_VALOR_IPI, DS_REGRA_BASE_ICMS, DS_REGRA_BASE_ICMSST, DS_REGRA_VALOR_ICMS, DS_REGRA_VALOR_ICMSST " &
                                         "FROM DBO.SEL_NOTAS_EMITIDAS_ITENS             WHERE CD_NOTA       = " & Cod_Lancamento
                        Case 3
                            SQL_Regras = "SELECT CD_ITEM, DS_REGRA_BASE_IPI, DS_REGRA_VALOR_IPI, DS_REGRA_BASE_ICMS, DS_REGRA_BASE_ICMSST, DS_REGRA_VALOR_ICMS, DS_REGRA_VALOR_ICMSST " &
                                         "FROM DBO.SEL_PEDIDOS_ITENS                    WHERE CD_PEDIDO     = " & Cod_Lancamento
                    End Select
                    .Open(SQL_Regras, , 2, 1)
                    SQL_Regras = String.Empty

                    If .RecordCount > 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Filtrando Natureza Estoque - Regra Impostos Rateio."
                        Application.DoEvents()
                        ' The filter keeps a row if any of the six rule columns is non-empty, and
                        ' RecordCount then counts only those rows, which is why it is checked
                        ' again.
                        .Filter = "(DS_REGRA_BASE_IPI <> '') OR (DS_REGRA_VALOR_IPI <> '') OR (DS_REGRA_BASE_ICMS <> '') OR (DS_REGRA_BASE_ICMSST <> '') OR (DS_REGRA_VALOR_ICMS <> '') OR (DS_REGRA_VALOR_ICMSST <> '')"
                        If .RecordCount > 0 Then
                            Do While .EOF <> True
                                ' The origin passed on matches the source view, so origin 2 reads
                                ' SEL_NOTAS_EMITIDAS_ITENS and calls with 2.
                                Select Case Nr_Origem
                                    Case 0 '  Compras ( Notas Fiscais )
                                        Regra_Calculo_Impostos(Cod_Lancamento, .Fields("CD_ITEM").Value, 0)
                                    Case 1 '  Itens Notas de Faturamento 
                                        Regra_Calculo_Impostos(Cod_Lancamento, .Fields("CD_ITEM").Value, 1)
                                    Case 2 '  Itens Notas Emitidas 
                                        Regra_Calculo_Impostos(Cod_Lancamento, .Fields("CD_ITEM").Value, 2)
                                    Case 3 '  Itens de Pedidos 
                                        Regra_Calculo_Impostos(Cod_Lancamento, .Fields("CD_ITEM").Value, 3)
                                End Select
                                .MoveNext()
                            Loop
                        End If
                    End If
                End With
                If rsRegras.State = 1 Then rsRegras.Close()
                rsRegras = Nothing
            Catch ex As Exception
                Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Finally
                ' On success the recordset is already Nothing, so this close only runs when an
                ' exception left it open.
                If rsRegras IsNot Nothing AndAlso rsRegras.State = 1 Then rsRegras.Close()
            End Try
        End If

    End Sub

End Module
