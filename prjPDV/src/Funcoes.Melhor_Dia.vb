' Helper functions for the sales screen: they normalise a typed time, check a sale price against
' stored minimums, warn when NFC-e is not configured for the current branch, read due-day
' settings, and build a salesperson filter. Most of them open an ADODB recordset with a
' client-side cursor on the shared connection CnBanco, read at most one row, close it, and then
' either return a value or fill ByRef parameters. Several of them show a waiting message in
' frm_Principal.st_Status and set it back to "Pronto." when done. Exceptions go to Trata_Erros
' with the current method name appended.
Imports ADODB
Imports Mivorio.Empresarial.DBO

Partial Module Funcoes
    ''' <summary>
    ''' Rebuilds Hora as hh:mm:ss from however many digits were typed, with colons ignored. For
    ''' example, "1430" has four digits and becomes "14:30:00", and "14305" becomes "14:30:50".
    ''' Strings with no digits or more than six digits reach IsDate unchanged. Hora is passed ByVal,
    ''' so only the control's Text receives the result, and the error provider is set or cleared to
    ''' match.
    ''' </summary>
    Function Format_Hora(CP_Data As Windows.Forms.Control, Hora As String) As Boolean
        Try
            Hora = Replace(Hora, ":", "")
            Select Case Len(Hora)
                Case 1
                    Hora &= "0:00:00"
                Case 2
                    Hora &= ":00:00"
                Case 3
                    Hora = Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 1) & "0:00"
                Case 4
                    Hora = Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":00"
                Case 5
                    Hora = Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 1) & "0"
                Case 6
                    Hora = Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 2)
            End Select
            If IsDate(Hora) Then
                ' Keeps at most eight characters, which is exactly the length of the hh:mm:ss form
                ' built above.
                CP_Data.Text = Mid(Hora, 1, 8)
                Call Provider_Erro(frm_Principal.ErrorProvider, CP_Data, "")
                Format_Hora = True
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, CP_Data, "A Hora Informada é Inválida.")
                Format_Hora = False
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Format_Hora = False
        End Try
    End Function

    ''' <summary>
    ''' Returns False and shows a message when the sale price is below the allowed minimum;
    ''' otherwise it returns True, including when the material has no row. The material's
    ''' VL_MINIMO_VENDA is checked first. The price-table minimum is consulted only when the price
    ''' clears the material minimum and a price table code is greater than zero.
    ''' </summary>
    Function Verifica_Valor_Minimo(ByVal Cd_Material As Long, ByVal Vl_Venda As String, ByVal Cod_Tabela_Preco As String, ByVal Cod_Carteira As String, ByVal Cod_FrPagto As String, ByVal X_Produto_Condicao_Especial As Boolean, ByVal Vl_Unitario_Condicao_Especial As String) As Boolean
        Try
            ' Non-numeric inputs are replaced with "0" so the later CDbl calls and the
            ' concatenated SQL always receive a number.
            If Not IsNumeric(Vl_Venda) Then
                Vl_Venda = "0"
            End If

            If Not IsNumeric(Cod_FrPagto) Then
                Cod_FrPagto = "0"
            End If

            If Not IsNumeric(Cod_Carteira) Then
                Cod_Carteira = "0"
            End If

            If Not IsNumeric(Cod_Tabela_Preco) Then
                Cod_Tabela_Preco = "0"
            End If

            If Not IsNumeric(Vl_Unitario_Condicao_Especial) Then
                Vl_Unitario_Condicao_Especial = "0"
            End If
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Mínimo."

            Dim RECORDSET As New ADODB.Recordset
            Dim Sql As String = ""
            Dim Verifica As Boolean = True
            RECORDSET.ActiveConnection = CnBanco
            RECORDSET.CursorLocation = CursorLocationEnum.adUseClient
            Sql = "SELECT VL_MINIMO_VENDA FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = " & Cd_Material

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RECORDSET, Sql)
            Sql = String.Empty

            If RECORDSET.RecordCount > 0 Then
                'VERIFICA VALOR MÍNIMO DO ITEM
                If CDbl(Vl_Venda) < CDbl(RECORDSET.Fields("VL_MINIMO_VENDA").Value) Then
                    ' The special-condition floor replaces the normal minimum only when both the
                    ' global setting and the product flag are True. For example, with a minimum of
                    ' 10, a sale of 8 and a special value of 7, the sale passes; with a special
                    ' value of 9, it is rejected.
                    If (X_Permitir_Venda_Abaixo_Minimo_Condicoes_Especiais And X_Produto_Condicao_Especial) Then
                        If CDbl(Vl_Venda) < CDbl(Vl_Unitario_Condicao_Especial) Then
                            MsgBox("VALOR DE VENDA MENOR QUE O MÍNIMO PERMITIDO DE ACORDO COM CONDIÇÃO ESPECIAL DE VENDA!" & vbNewLine & vbNewLine & "Valor Mínimo Condição Especial: " & Format(CDbl(Vl_Unitario_Condicao_Especial), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Verifica = False
                        End If
                    Else
                        MsgBox("VALOR DE VENDA MENOR QUE O MÍNIMO PERMITIDO!" & vbNewLine & vbNewLine & "Valor Mínimo de Venda: " & RECORDSET.Fields("VL_MINIMO_VENDA").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Verifica = False
                    End If
                Else
                    ' Compares the string numerically, so the "0" substituted above skips the
                    ' whole price-table check.
                    If Cod_Tabela_Preco > 0 Then
                        Dim Vl_Minimo As String = "0"

                        ' The same recordset object is reused for the next query, so it must be
                        ' closed before it is reopened.
                        If RECORDSET.State = ADODB.ObjectStateEnum.adStateOpen Then
                            RECORDSET.Close()
                        End If
                        ' The first lookup looks for a table row tied to either the payment method
                        ' or the wallet.
                        Sql = "SELECT VL_MINIMO FROM DBO.TBL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & Cod_Tabela_Preco & " AND CD_MATERIAL = " & Cd_Material & " AND (CD_FORMA_PAGAMENTO = " & Cod_FrPagto & " OR CD_CARTEIRA = " & Cod_Carteira & ")"

                        Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RECORDSET, Sql)
                        Sql = String.Empty

                        If RECORDSET.RecordCount > 0 Then
                            Vl_Minimo = RECORDSET.Fields("VL_MINIMO").Value
                        Else
                            If RECORDSET.State = ADODB.ObjectStateEnum.adStateOpen Then
                                RECORDSET.Close()
                            End If
                            ' The fallback row is the generic one, with no payment method and no
                            ' wallet, and it is used only when no specific row exists.
                            Sql = "SELECT VL_MINIMO FROM DBO.TBL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & Cod_Tabela_Preco & " AND CD_MATERIAL = " & Cd_Material & " AND CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA IS NULL"

                            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RECORDSET, Sql)
                            Sql = String.Empty

                            If RECORDSET.RecordCount > 0 Then
                                Vl_Minimo = RECORDSET.Fields("VL_MINIMO").Value
                            End If
                        End If

                        ' A price-table minimum of zero, whether absent or stored as 0, means
                        ' there is no restriction from the table.
                        If Vl_Minimo > 0 Then
                            If CDbl(Vl_Venda) < CDbl(Vl_Minimo) Then
                                If (X_Permitir_Venda_Abaixo_Minimo_Condicoes_Especiais And X_Produto_Condicao_Especial) Then
                                    If CDbl(Vl_Venda) < CDbl(Vl_Unitario_Condicao_Especial) Then
                                        MsgBox("VALOR DE VENDA MENOR QUE O MÍNIMO PERMITIDO DE ACORDO COM CONDIÇÃO ESPECIAL DE VENDA!" & vbNewLine & vbNewLine & "Valor Mínimo Condição Especial: " & Format(CDbl(Vl_Unitario_Condicao_Especial), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                        Verifica = False
                                    End If
                                Else
                                    MsgBox("VALOR DE VENDA MENOR QUE O MÍNIMO PERMITIDO NA TABELA DE PREÇO!" & vbNewLine & vbNewLine & "Valor Mínimo de Venda: " & Format(CDbl(Vl_Minimo), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Verifica = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Reached on every non-exception path, so the status bar is reset and frm_Chamou is
            ' cleared no matter which branch decided the result.
            RECORDSET.Close()
            RECORDSET = Nothing
            frm_Chamou = ""
            frm_Principal.st_Status.Text = "Pronto."
            Return Verifica
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only warns; it does not stop the caller. The warning appears when the repository query for
    ''' NR_AMBIENTE of Codigo_Filial returns Nothing.
    ''' </summary>
    Sub Verifica_Configuracoes_NFCe()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Configurações NFC-e."

            If RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT NR_AMBIENTE FROM DBO.TBL_NFCE_CONFIGURACOES WHERE CD_FILIAL = " & Codigo_Filial) Is Nothing Then

                MsgBox("AMBIENTE NFC-E NÃO ESTÁ CONFIGURADO PARA A FILIAL ATUAL!" & vbNewLine & "VERIFIQUE AS CONFIGURAÇÕES." & vbNewLine & vbNewLine & "[MENU FISCAL / NFC-E / CONFIGURAÇÕES ]", MsgBoxStyle.Exclamation, My.Application.Info.Title)

            End If

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the payment method's installment flag. With no row, the function returns False.
    ''' </summary>
    Function Verifica_Parcelas(ByVal Cd_Forma_Pagamento As Long) As Boolean
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Parcelas."

            Dim Verifica As Boolean = False

            Dim RECORDSET As New ADODB.Recordset
            Dim Sql As String = ""
            RECORDSET.ActiveConnection = CnBanco
            RECORDSET.CursorLocation = CursorLocationEnum.adUseClient
            Sql = "SELECT X_VERIFICA_PARCELAS FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & Cd_Forma_Pagamento


            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RECORDSET, Sql)
            Sql = String.Empty

            ' AndAlso keeps Fields from being read when the query returned no row.
            If RECORDSET.RecordCount > 0 AndAlso RECORDSET.Fields("X_VERIFICA_PARCELAS").Value = True Then
                Verifica = True
            Else
                Verifica = False
            End If

            RECORDSET.Close()
            RECORDSET = Nothing

            frm_Principal.st_Status.Text = "Pronto."

            Return Verifica
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Reads the entity's preferred due day. ISNULL turns a stored null into 0, and a missing
    ''' entity also gives 0, so 0 means "not set" for callers.
    ''' </summary>
    Function Calcula_Melhor_Dia(ByVal Cd_Entidade As Long) As Long
        Try
            Dim RECORDSET As New ADODB.Recordset
            Dim Sql As String = ""
            Dim Nr_Melhor_Dia As Long = 0
            RECORDSET.ActiveConnection = CnBanco
            RECORDSET.CursorLocation = CursorLocationEnum.adUseClient

            Sql = "SELECT ISNULL(NR_MELHOR_DIA,0) AS NR_MELHOR_DIA FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & Cd_Entidade & ")"
            ' Opens the recordset directly with a dynamic, read-only cursor instead of going
            ' through Abrir_RecordSet.
            RECORDSET.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            ' Resets the shared Codigo_Pesquisado to 0 as a side effect of every call that gets
            ' past the Open.
            Codigo_Pesquisado = 0

            Sql = String.Empty

            If RECORDSET.RecordCount > 0 Then
                Nr_Melhor_Dia = RECORDSET.Fields("NR_MELHOR_DIA").Value
            Else
                Nr_Melhor_Dia = 0
            End If

            RECORDSET.Close()
            RECORDSET = Nothing

            Return Nr_Melhor_Dia
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Overwrites Nr_Melhor_Dia only when the payment method's day is positive, padded to two
    ''' digits. For example, "5" becomes "05". A value of "0", an empty string or a non-numeric
    ''' string leaves the caller's current day in place.
    ''' </summary>
    Sub Calcula_Melhor_Dia_Forma_Pagamento_Com_Valor(ByVal Cd_Forma_Pagamento As Long, ByVal Nr_Melhor_Dia_Forma_Pagamento As String, ByRef Nr_Melhor_Dia As String)
        Try

            If Not IsNumeric(Nr_Melhor_Dia_Forma_Pagamento) Then
                ' Assigns the number 0 to the String parameter, which stores "0" so the comparison
                ' below is false.
                Nr_Melhor_Dia_Forma_Pagamento = 0
            End If

            If Nr_Melhor_Dia_Forma_Pagamento > 0 Then
                Nr_Melhor_Dia = Format(CDbl(Nr_Melhor_Dia_Forma_Pagamento), "00")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as the previous routine, but the day comes from the payment method's
    ''' NR_DIA_PADRAO_VENCIMENTO. For example, 7 becomes "07", while 0, null or a missing row leaves
    ''' Nr_Melhor_Dia unchanged.
    ''' </summary>
    Sub Calcula_Melhor_Dia_Forma_Pagamento(ByVal Cd_Forma_Pagamento As Long, ByRef Nr_Melhor_Dia As String)
        Try
            Dim RECORDSET As New ADODB.Recordset
            Dim Sql As String = ""
            RECORDSET.ActiveConnection = CnBanco
            RECORDSET.CursorLocation = CursorLocationEnum.adUseClient

            Sql = "SELECT ISNULL(NR_DIA_PADRAO_VENCIMENTO,0) AS NR_MELHOR_DIA FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (CD_FORMA_PAGAMENTO = " & Cd_Forma_Pagamento & ")"
            RECORDSET.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            Codigo_Pesquisado = 0

            Sql = String.Empty

            If RECORDSET.RecordCount > 0 Then
                If CDbl(RECORDSET.Fields("NR_MELHOR_DIA").Value) > 0 Then
                    Nr_Melhor_Dia = Format(CDbl(RECORDSET.Fields("NR_MELHOR_DIA").Value), "00")
                End If
            End If

            RECORDSET.Close()
            RECORDSET = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same lookup as Calcula_Melhor_Dia but on NR_MELHOR_DIA_DA_VIRADA, with 0 for null or a
    ''' missing entity, and it also resets Codigo_Pesquisado.
    ''' </summary>
    Function Calcula_Melhor_Dia_da_Virada(ByVal Cd_Entidade As Long) As Long
        Try
            Dim RECORDSET As New ADODB.Recordset
            Dim Sql As String = ""
            Dim Nr_Melhor_Dia As Long = 0
            RECORDSET.ActiveConnection = CnBanco
            RECORDSET.CursorLocation = CursorLocationEnum.adUseClient

            Sql = "SELECT ISNULL(NR_MELHOR_DIA_DA_VIRADA,0) AS NR_MELHOR_DIA_DA_VIRADA FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & Cd_Entidade & ")"
            RECORDSET.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            Codigo_Pesquisado = 0

            Sql = String.Empty

            If RECORDSET.RecordCount > 0 Then
                Nr_Melhor_Dia = RECORDSET.Fields("NR_MELHOR_DIA_DA_VIRADA").Value
            Else
                Nr_Melhor_Dia = 0
            End If

            RECORDSET.Close()
            RECORDSET = Nothing

            Return Nr_Melhor_Dia
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Fills both ByRef values from the agreement, each padded to two digits. The minimum-days
    ''' value is written only when the due day is also positive, so an agreement with due day 0
    ''' leaves both outputs as the caller set them.
    ''' </summary>
    Sub Calcula_Melhor_Dia_Convenio(ByVal Cd_Convenio As Long, ByRef Nr_Melhor_Dia As String, ByRef Nr_Minimo_Dia As String)
        Try
            Dim RECORDSET As New ADODB.Recordset
            Dim Sql As String = ""
            RECORDSET.ActiveConnection = CnBanco
            RECORDSET.CursorLocation = CursorLocationEnum.adUseClient

            Sql = "SELECT ISNULL(NR_DIA_VENCIMENTO,0) AS NR_MELHOR_DIA, ISNULL(NR_DIAS_MINIMO_VENCIMENTO,0) AS NR_DIAS_MINIMO_VENCIMENTO FROM DBO.TBL_CONVENIOS WHERE (CD_CONVENIO = " & Cd_Convenio & ")"
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RECORDSET, Sql)

            Codigo_Pesquisado = 0
            Sql = String.Empty

            If RECORDSET.RecordCount > 0 Then
                If CDbl(RECORDSET.Fields("NR_MELHOR_DIA").Value) > 0 Then
                    Nr_Melhor_Dia = Format(CDbl(RECORDSET.Fields("NR_MELHOR_DIA").Value), "00")
                    If CDbl(RECORDSET.Fields("NR_DIAS_MINIMO_VENCIMENTO").Value) > 0 Then
                        Nr_Minimo_Dia = Format(CDbl(RECORDSET.Fields("NR_DIAS_MINIMO_VENCIMENTO").Value), "00")
                    End If
                End If
            End If

            RECORDSET.Close()
            RECORDSET = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a WHERE fragment that limits rows to the logged-in salesperson's own records or to
    ''' entities linked to that salesperson. For example, salesperson 3 linked to entities 10 and 12
    ''' gives " AND (CD_VENDEDOR = 3 OR CD_ENTIDADE = 10 OR CD_ENTIDADE = 12)".
    ''' </summary>
    Function Verifica_Vendedores_Entidade() As String
        Try
            ' The opening parenthesis here is closed after the loop, so the OR terms stay grouped
            ' under the leading AND.
            Dim Filtro As String = " AND (CD_VENDEDOR = " & Codigo_Usuario_Vendedor
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Entidades para o Vendedor."
            ' Counting first means the entity query runs only when there are link rows, and with
            ' none the fragment is just the CD_VENDEDOR condition.
            Dim Existe As Long = Busca_Count("TBL_ENTIDADES_VENDEDORES", "CD_VENDEDOR = " & Codigo_Usuario_Vendedor)

            If Existe > 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Buscando Entidades do Vendedor."

                Dim RECORDSET As New ADODB.Recordset
                Dim Sql As String
                RECORDSET.ActiveConnection = CnBanco
                RECORDSET.CursorLocation = CursorLocationEnum.adUseClient
                Sql = "SELECT CD_ENTIDADE FROM DBO.TBL_ENTIDADES_VENDEDORES WHERE CD_VENDEDOR = " & Codigo_Usuario_Vendedor

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RECORDSET, Sql)
                Sql = String.Empty

                If RECORDSET.RecordCount > 0 Then
                    Do While Not RECORDSET.EOF
                        Filtro &= " OR CD_ENTIDADE = " & RECORDSET.Fields("CD_ENTIDADE").Value

                        RECORDSET.MoveNext()
                    Loop
                End If

                RECORDSET.Close()
                RECORDSET = Nothing
            End If

            Filtro &= ")"
            frm_Principal.st_Status.Text = "Pronto."

            Return Filtro
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            ' On error the function returns an empty string, so a caller that appends the result
            ' adds no condition at all.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the column total as a String. COALESCE makes a sum over zero matching rows come out
    ''' as 0 rather than null, and Campo, Tabela and Filtro are inserted into the SQL text as given.
    ''' </summary>
    Function Sum_Campo_Tabela(Campo As String, Tabela As String, Filtro As String) As String
        Try
            ' O Campo Tabela Não Foi Preenchido
            If Len(Tabela) = 0 Then
                ' The Integer 0 is converted to the String return type, so callers receive "0".
                Return 0
            Else
                ' Passes Decimal.Zero and False to retornarValorConsulta along with the assembled
                ' query, and the Decimal result is turned into text by the String return type.
                Return retornarValorConsulta(Of Decimal)("SELECT COALESCE(SUM(" & Campo & "),0) AS SOMA FROM " & Tabela & " WHERE " & Filtro, Decimal.Zero, False)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return 0
        End Try
    End Function

End Module
