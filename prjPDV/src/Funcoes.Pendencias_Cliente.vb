' Provides point-of-sale helpers for customer credit checks, document masking and writing amounts
' in words. Get_Pendencias_Cliente decides whether a customer has overdue receivables or cheques
' beyond a grace period of days. When it finds any, it loads them into the module-level
' Lista_Pendencias_Financeiras for the pendencies form. Mascara_IE formats a state registration
' number using a mask read from the states table. NumeroToExtenso writes a Decimal as Portuguese
' currency text, using getInteger for the whole part and getDecimal for the cents.
Partial Module Funcoes

    Function Get_Pendencias_Cliente(ByVal Cod_Forma_Pagamento As String, ByVal Ds_Campo As String, ByVal Ds_Tabela As String, ByVal Cod_Entidade As String, ByVal Ds_Filtro As String, ByVal X_Exibir_Mensagem As Boolean, ByVal X_Validar_Forma_Pagamento As Boolean) As Boolean
        Dim Rst_Query As ADODB.Recordset = Nothing
        Try
            Dim Ds_Sql As String = ""
            Dim Ds_Sql_Pendencia As String = ""
            Dim Ds_Dias_Liberar_Vendas As String = ""
            Dim Bo_Venda_Permitida As Boolean = True
            Dim Bo_Possui_Pendencia_Financeira As Boolean

            ' A numeric payment method reads its X_VERIFICA_CREDITO flag into Bo_Venda_Permitida.
            ' A False flag skips every check, so the function returns False. A non-numeric code
            ' leaves the flag True and the check runs.
            If X_Validar_Forma_Pagamento Then
                If IsNumeric(Cod_Forma_Pagamento) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Fr. Pagto. Verifica Crédito."
                    Bo_Venda_Permitida = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_VERIFICA_CREDITO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento, "", "", False)
                End If
            Else
                Bo_Venda_Permitida = True
            End If

            If Bo_Venda_Permitida Then
                Dim Cod_Grupo_Entidade As String = ""

                If Variaveis.X_Verificar_Pendencias_Financeiras_Grupo_Entidade AndAlso IsNumeric(Cod_Entidade) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Grupo - Entidade."
                    Cod_Grupo_Entidade = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_GRUPO", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cod_Entidade, "", "", False)

                    If IsNumeric(Cod_Grupo_Entidade) Then
                        ' AND binds tighter than OR, so the filter becomes (group match AND
                        ' positive balance) OR the caller's filter. Any positive-balance title of
                        ' another entity in the same group then also counts as a pendency.
                        Ds_Filtro = "(CD_GRUPO_ENTIDADE = " & Cod_Grupo_Entidade & " AND VL_SALDO > 0 OR " & Ds_Filtro & ")"
                    End If
                End If

                If IsNumeric(Cod_Entidade) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dias Liberar Venda - Entidade."
                    Ds_Dias_Liberar_Vendas = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_DIAS_LIBERAR_VENDAS", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cod_Entidade, "", "", False)
                End If

                ' The entity's own grace days take priority. The company's value is read only when
                ' the entity has no numeric value. If neither is numeric, both scans below are
                ' skipped and the result is False.
                If Not IsNumeric(Ds_Dias_Liberar_Vendas) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dias Liberar Venda - Empresa."
                    Ds_Dias_Liberar_Vendas = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_DIAS_LIBERAR_VENDAS", "TBL_EMPRESAS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)
                End If

                Rst_Query = New ADODB.Recordset
                Rst_Query.ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor is needed so RecordCount returns a real count before the
                ' loops below.
                Rst_Query.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Pendências Financeiras."
                If IsNumeric(Ds_Dias_Liberar_Vendas) Then
                    With Rst_Query
                        If .State = 1 Then
                            .Close()
                        End If

                        ' The first scan reads only the date column named by Ds_Campo and excludes
                        ' grouped boletos. It stops at the first overdue row, since a single one
                        ' is enough to block.
                        Ds_Sql = "SELECT " & Ds_Campo & " FROM DBO." & Ds_Tabela & " WHERE " & Ds_Filtro & " AND X_BOLETO_AGRUPADO = 0"
                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Query, Ds_Sql)
                        Ds_Sql = String.Empty

                        If .RecordCount > 0 Then
                            .MoveFirst()
                            Do While Not .EOF
                                ' A row is overdue when the server login date is later than the
                                ' date plus the grace days. For example, a date 10 days before
                                ' login with 5 grace days gives DateDiff 5, which is overdue. With
                                ' 10 grace days, DateDiff is 0, which is not overdue.
                                If DateDiff(DateInterval.Day, CDate(.Fields(Ds_Campo).Value).AddDays(Ds_Dias_Liberar_Vendas), CDate(Variaveis.Dt_Servidor_Login)) > 0 Then
                                    Bo_Possui_Pendencia_Financeira = True
                                    Exit Do
                                End If
                                .MoveNext()
                            Loop
                        End If
                    End With
                End If

                ' Cheques receivable are checked only when no overdue title was found. They use
                ' the same filter, without the grouped-boleto condition. Any error here is
                ' swallowed, leaving the flag as it was.
                If Not Bo_Possui_Pendencia_Financeira Then
                    Try
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Pendências Financeiras Cheques."
                        If IsNumeric(Ds_Dias_Liberar_Vendas) Then
                            With Rst_Query
                                If .State = 1 Then
                                    .Close()
                                End If

                                Ds_Sql = "SELECT " & Ds_Campo & " FROM DBO.SRE_FINANCEIRO_CHEQUES_RECEBIDOS_ARECEBER WHERE " & Ds_Filtro
                                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Query, Ds_Sql)
                                Ds_Sql = String.Empty

                                If .RecordCount > 0 Then
                                    .MoveFirst()
                                    Do While Not .EOF
                                        If DateDiff(DateInterval.Day, CDate(.Fields(Ds_Campo).Value).AddDays(Ds_Dias_Liberar_Vendas), CDate(Variaveis.Dt_Servidor_Login)) > 0 Then
                                            Bo_Possui_Pendencia_Financeira = True
                                            Exit Do
                                        End If
                                        .MoveNext()
                                    Loop
                                End If
                            End With
                        End If
                    Catch
                    End Try
                End If

                ' The detail pass re-queries all columns and applies the same overdue test. It
                ' fills the list with only the rows that actually exceed the grace period.
                If Bo_Possui_Pendencia_Financeira Then
                    frm_Principal.st_Status.Text = "Aguarde... Carregando Pendências Financeiras."
                    With Rst_Query
                        If .State = 1 Then
                            .Close()
                        End If

                        Ds_Sql = "SELECT * FROM DBO." & Ds_Tabela & " WHERE " & Ds_Filtro & " AND X_BOLETO_AGRUPADO = 0"
                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Query, Ds_Sql)
                        Ds_Sql = String.Empty

                        If .RecordCount > 0 Then
                            .MoveFirst()
                            Lista_Pendencias_Financeiras = New List(Of Pendencias_Financeiras)
                            Do While Not .EOF
                                If DateDiff(DateInterval.Day, CDate(.Fields(Ds_Campo).Value).AddDays(Ds_Dias_Liberar_Vendas), CDate(Variaveis.Dt_Servidor_Login)) > 0 Then
                                    ' Each overdue row adds one text line to Ds_Sql_Pendencia. The
                                    ' document number is padded to nine digits, so 123 becomes
                                    ' 000000123.
                                    Ds_Sql_Pendencia &= "Documento: " & Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000000") & "   Parcela: " & .Fields("NR_PARCELA").Value & "   " & "Data de Vencimento: " & .Fields("DT_VENCIMENTO").Value & "   " & "Valor: " & .Fields("VL_SALDO").Value & vbNewLine

                                    ' The final constructor argument is False when the row belongs
                                    ' to the queried customer. It is True when the row came in
                                    ' through the group clause, i.e. another entity. "CR" marks a
                                    ' receivable and "CH" a cheque.
                                    If .Fields("CD_CLIENTE").Value = Cod_Entidade Then
                                        Lista_Pendencias_Financeiras.Add(New Pendencias_Financeiras(.Fields("CD_CLIENTE").Value, .Fields("DS_CLIENTE").Value, Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000000"), .Fields("NR_PARCELA").Value, .Fields("DT_VENCIMENTO").Value, .Fields("VL_SALDO").Value, "CR", False))
                                    Else
                                        Lista_Pendencias_Financeiras.Add(New Pendencias_Financeiras(.Fields("CD_CLIENTE").Value, .Fields("DS_CLIENTE").Value, Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000000"), .Fields("NR_PARCELA").Value, .Fields("DT_VENCIMENTO").Value, .Fields("VL_SALDO").Value, "CR", True))
                                    End If
                                End If
                                .MoveNext()
                            Loop

                            ' The query context (date column, grace days, table and filter) is
                            ' stored only on the first item of the list.
                            If Lista_Pendencias_Financeiras.Count > 0 Then
                                Lista_Pendencias_Financeiras(0).Campo = Ds_Campo
                                Lista_Pendencias_Financeiras(0).Dias_Liberar_Credito = Ds_Dias_Liberar_Vendas
                                Lista_Pendencias_Financeiras(0).Tabela = Ds_Tabela
                                Lista_Pendencias_Financeiras(0).Filtro = Ds_Filtro
                            End If
                        End If
                    End With

                    frm_Principal.st_Status.Text = "Aguarde... Carregando Pendências Financeiras - Cheques."
                    With Rst_Query
                        If .State = 1 Then
                            .Close()
                        End If

                        Ds_Sql = "SELECT * FROM DBO.SRE_FINANCEIRO_CHEQUES_RECEBIDOS_ARECEBER WHERE " & Ds_Filtro
                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Query, Ds_Sql)
                        Ds_Sql = String.Empty

                        If .RecordCount > 0 Then
                            .MoveFirst()
                            ' The list is created here only if the receivables pass added nothing.
                            ' This happens when the pendency was found among cheques alone.
                            If Lista_Pendencias_Financeiras Is Nothing Then
                                Lista_Pendencias_Financeiras = New List(Of Pendencias_Financeiras)
                            End If
                            Do While Not .EOF
                                If DateDiff(DateInterval.Day, CDate(.Fields(Ds_Campo).Value).AddDays(Ds_Dias_Liberar_Vendas), CDate(Variaveis.Dt_Servidor_Login)) > 0 Then
                                    Ds_Sql_Pendencia &= "Documento: " & Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000000") & "   Parcela: " & .Fields("NR_PARCELA").Value & "   " & "Data de Vencimento: " & .Fields("DT_VENCIMENTO").Value & "   " & "Valor: " & .Fields("VL_SALDO").Value & vbNewLine

                                    If .Fields("CD_CLIENTE").Value = Cod_Entidade Then
                                        Lista_Pendencias_Financeiras.Add(New Pendencias_Financeiras(.Fields("CD_CLIENTE").Value, .Fields("DS_CLIENTE").Value, Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000000"), .Fields("NR_PARCELA").Value, .Fields("DT_VENCIMENTO").Value, .Fields("VL_SALDO").Value, "CH", False))
                                    Else
                                        Lista_Pendencias_Financeiras.Add(New Pendencias_Financeiras(.Fields("CD_CLIENTE").Value, .Fields("DS_CLIENTE").Value, Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000000"), .Fields("NR_PARCELA").Value, .Fields("DT_VENCIMENTO").Value, .Fields("VL_SALDO").Value, "CH", True))
                                    End If
                                End If
                                .MoveNext()
                            Loop

                            ' The context is written again from the cheque pass when the first
                            ' item's Entidade is not numeric.
                            If Not IsNumeric(Lista_Pendencias_Financeiras(0).Entidade) Then
                                Lista_Pendencias_Financeiras(0).Campo = Ds_Campo
                                Lista_Pendencias_Financeiras(0).Dias_Liberar_Credito = Ds_Dias_Liberar_Vendas
                                Lista_Pendencias_Financeiras(0).Tabela = Ds_Tabela
                                Lista_Pendencias_Financeiras(0).Filtro = Ds_Filtro
                            End If
                        End If
                    End With

                    ' The recordset is released here, and the Finally block also closes it on
                    ' error paths.
                    If Rst_Query.State = 1 Then
                        Rst_Query.Close()
                    End If
                    Rst_Query = Nothing

                    ' The warning and the call to Centra_Pesquisa_Sem_Maximizar with the
                    ' pendencies form happen only when the caller asks for messages. A silent
                    ' check just returns the flag.
                    If X_Exibir_Mensagem Then
                        MsgBox("A ENTIDADE POSSUI PENDÊNCIAS FINANCEIRAS." & vbNewLine & "LIMITE DE DIAS APÓS O VENCIMENTO DE DUPLICATAS: " & Ds_Dias_Liberar_Vendas, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Centra_Pesquisa_Sem_Maximizar(frm_Pendencias_Financeiras)
                    End If
                End If
            End If

            ' The module-level list is reset before returning on every path that reaches this
            ' line, including when no check ran.
            Lista_Pendencias_Financeiras = Nothing

            Get_Pendencias_Cliente = Bo_Possui_Pendencia_Financeira

        Catch Ex As Exception
            ' After an error is reported, the function returns its default value, False.
            Trata_Erros(Ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        Finally
            If Rst_Query IsNot Nothing AndAlso Rst_Query.State = 1 Then
                Rst_Query.Close()
            End If
        End Try
    End Function

    Function Mascara_IE(ByVal Ds_UF As String, ByVal Nr_IE As String) As String
        Try
            ' Dots, slashes and hyphens are removed so that only the raw characters reach the
            ' mask.
            Nr_IE = Replace(Nr_IE, ".", "")
            Nr_IE = Replace(Nr_IE, "/", "")
            Nr_IE = Replace(Nr_IE, "-", "")

            ' An empty value or the word ISENTO returns "ISENTO" without querying the database.
            If Trim(Nr_IE) = "" Or Trim(Nr_IE) = "ISENTO" Then
                Return "ISENTO"
            End If

            Dim Rst_Estado As New ADODB.Recordset
            With Rst_Estado
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' The UF is quoted with doubled apostrophes before being placed in the SQL text.
                Dim Ds_Sql As String = "SELECT DS_MARCARA_INSCRICAO FROM DBO.TBL_ENDERECO_ESTADOS WHERE DS_UF = '" & Replace(Ds_UF, "'", "''") & "'"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Estado, Ds_Sql)
                Ds_Sql = String.Empty

                ' In MaskedTextProvider a plain "." is a decimal-separator placeholder. Escaping
                ' it as "\." makes it a literal dot in the formatted output.
                Dim Ds_Mascara As String = Replace(.Fields("DS_MARCARA_INSCRICAO").Value, ".", "\.")
                Dim Provedor_Mascara As System.ComponentModel.MaskedTextProvider = New System.ComponentModel.MaskedTextProvider(Ds_Mascara)
                ' Set places the stripped characters into the mask positions. ToString then
                ' returns the text with the literals inserted.
                Provedor_Mascara.Set(Nr_IE)

                Nr_IE = Provedor_Mascara.ToString()

                .Close()
            End With
            Rst_Estado = Nothing

            Return Nr_IE
        Catch Ex As Exception
            ' On any error, such as no row for the UF, the error is reported and the function
            ' returns Nothing.
            Trata_Erros(Ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Function

    Function NumeroToExtenso(ByVal number As [Decimal]) As [String]
        Try
            If number = 0 Then
                Return "Zero Reais"
            End If

            ' The cents are the fractional part times 100, rounded by Convert.ToInt32, which
            ' rounds halves to even. For example, 12.345 gives 34.5, which becomes 34. The number
            ' is then truncated to its whole part.
            Dim decimal_part As Integer = Convert.ToInt32((number - Int(number)) * 100)
            number = Int(number)

            ' For example, 21.50 gives getInteger(21) + " Reais e " + "Cinquenta " + "centavos".
            ' getDecimal supplies the trailing space before "centavos". A value like 0.75 takes
            ' the number = 0 branch and yields "Setenta e Cinco centavos".
            If decimal_part > 0 Then
                If number = 1 Then
                    Return "Um Real e " + getDecimal(decimal_part) + "centavos"
                ElseIf number = 0 Then
                    Return getDecimal(decimal_part) + "centavos"
                Else
                    Return getInteger(number) + " Reais e " + getDecimal(decimal_part) + "centavos"
                End If
            Else
                If number = 1 Then
                    Return "Um Real"
                ElseIf number = 1000 Then
                    Return "UM MIL REAIS"
                Else
                    Return getInteger(number) + " Reais"
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Writes 0 to 99 in Portuguese words, with a trailing space after the last word. Values from
    ''' 100 to 255 match no case and return "".
    ''' </summary>
    Private Function getDecimal(ByVal number As Byte) As String
        Try
            Select Case number
                Case 0
                    Return ""
                Case 1 To 19
                    Dim array_number As String() = New String() {"Um", "Dois", "Três", "Quatro", "Cinco", "Seis", "Sete", "Oito", "Nove", "Dez", "Onze", "Doze", "Treze", "Quatorze", "Quinze", "Dezesseis", "Dezessete", "Dezoito", "Dezenove"}

                    ' Index number - 1 maps 1 to "Um" and 19 to "Dezenove".
                    Return array_number(number - 1) + " "

                Case 20 To 99
                    Dim array_number As String() = New String() {"Vinte", "Trinta", "Quarenta", "Cinquenta", "Sessenta", "Setenta", "Oitenta", "Noventa"}

                    ' The tens word is at index (number \ 10) - 2, since the table starts at
                    ' twenty. For example, 47 gives 4 - 2 = 2, "Quarenta". The recursive call for
                    ' the unit 7 adds "Sete ", producing "Quarenta e Sete ".
                    If number Mod 10 = 0 Then
                        Return array_number((number \ 10) - 2) + " "
                    Else
                        Return array_number((number \ 10) - 2) + " e " + getDecimal(number Mod 10)
                    End If
            End Select

            Return ""
        Catch
            Return ""
        End Try
    End Function

End Module
