' Handles the point-of-sale steps that reserve fiscal numbers and approve credit sales, sharing
' state through the Variaveis module and the form's status fields (st_Status, st_NrDocumeto,
' st_PDV, Vl_Saldo, Vl_Total). Numbering reads the last note number for the active printer model's
' series, company and branch. It writes the next number to the PDV row and advances the series
' counter, then repeats the same read-then-increment for the NSU, and finally records an MD5 of
' the PDV row. The credit check subtracts open receivables and cheques from the customer's limit
' and compares the rest with the sale total. Smaller helpers format item totals, gate messages and
' match payment-method names.
Imports Mivorio.Empresarial.DBO

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 1 when the series row exists for this company and branch, and 0 when a series lookup
    ''' finds no row or any exception occurs; the Long result narrows to Byte on return.
    ''' </summary>
    Private Function Documento_NotaFiscal_Numero_NFCe_SAT_CFe() As Byte
        Dim _Retorno As Long = 1
        ' Set only when a new note number is written in this call; the NSU step runs only when
        ' this flag is set, so a sale that already shows a number gets no new NSU.
        Dim _Numero_Reservado As Boolean = False
        Try
            'BUSCA O ÚLTIMO NUMERO DE CUPOM FISCAL CONTROLADO POR FILIAL
            Dim _DataSet As New ADODB.Recordset
            Dim _Sql As String = String.Empty

            With _DataSet
                .ActiveConnection = ConexaoBd.CnBanco
                ' 3 is the ADO client-side cursor, which lets RecordCount below return the real
                ' row count.
                .CursorLocation = 3

                ' NFCe uses Cd_Serie_NFCe, while SatCfe and model 12 share Cd_Serie_SAT_CFe; the
                ' two queries differ only in that series code.
                Select Case Variaveis.Codigo_Modelo_Impressora

                    Case ModeloImpressora.Nfce

                        ' ISNULL turns an empty counter into 0, so the first note issued for a new
                        ' series becomes 1.
                        _Sql = "SELECT ISNULL(NR_ULTIMA_NOTA,0) AS NR_DOCUMENTO FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & Variaveis.Cd_Serie_NFCe & ")" & _
                        " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")" & _
                        " AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"

                    Case ModeloImpressora.SatCfe,
                         12

                        _Sql = "SELECT ISNULL(NR_ULTIMA_NOTA,0) AS NR_DOCUMENTO FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & Variaveis.Cd_Serie_SAT_CFe & ")" & _
                        " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")" & _
                        " AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"

                End Select

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, _DataSet, _Sql)

                _Sql = String.Empty

                ' No row means the series is not registered for this company and branch, so the
                ' method shows the message and returns 0.
                If .RecordCount > 0 Then

                    ' A numeric st_NrDocumeto means a number was already reserved for this sale,
                    ' so a repeated call keeps it instead of consuming another.
                    If Not IsNumeric(st_NrDocumeto.Text) Then

                        st_Status.Text = "Aguarde... Gerando Nr. da Nota do Documento."

                        'Caso o PDV não tenha o Numero de Nota
                        'GRAVA O NOVO Nº DE NOTA NA TABELA DE PDV PARA FICAR VINCULADO
                        'A NOTA A PAGAMENTO EFETUADO PELO PDV.
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET NR_CUPOM_FISCAL = " & .Fields("NR_DOCUMENTO").Value + 1 & " WHERE (CD_PDV = " & CLng(st_PDV.Text) & ")")

                        st_Status.Text = "Aguarde... Atualizando Última NF Emitida."

                        ' Example: NR_ULTIMA_NOTA is 41, so the PDV row gets 42, the series
                        ' counter is set to 42 and the next call issues 43. The read and both
                        ' updates are separate statements with no transaction in this method.
                        Select Case Variaveis.Codigo_Modelo_Impressora
                            Case ModeloImpressora.Nfce
                                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NOTA = " & .Fields("NR_DOCUMENTO").Value + 1 & " WHERE (CD_SERIE = " & Variaveis.Cd_Serie_NFCe & ")" & _
                                       " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")" & _
                                       " AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")")

                            Case ModeloImpressora.SatCfe,
                                 12

                                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NOTA = " & .Fields("NR_DOCUMENTO").Value + 1 & " WHERE (CD_SERIE = " & Variaveis.Cd_Serie_SAT_CFe & ")" & _
                                   " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")" & _
                                   " AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")")
                        End Select

                        st_NrDocumeto.Text = .Fields("NR_DOCUMENTO").Value + 1
                        _Numero_Reservado = True

                    End If

                Else

                    MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                               My.Application.Info.Title)

                    _Retorno = 0

                End If

                .Close()
            End With

            ' Runs only after a fresh number was reserved and the series row was found.
            If _Numero_Reservado AndAlso
                _Retorno = 1 Then

                With _DataSet

                    ' State 1 is adStateOpen; the recordset was already closed above, so this only
                    ' guards a reopen.
                    If .State = 1 Then .Close()

                    Select Case Variaveis.Codigo_Modelo_Impressora

                        Case ModeloImpressora.Nfce

                            ' NR_ULTIMA_NSU is handled the same way as the note counter: null
                            ' reads as 0 and the next value is the stored value plus 1.
                            _Sql = "SELECT ISNULL(NR_ULTIMA_NSU,0) AS NR_NSU FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & Variaveis.Cd_Serie_NFCe & ")" & _
                                    " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")" & _
                                    " AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"

                        Case ModeloImpressora.SatCfe,
                         12

                            _Sql = "SELECT ISNULL(NR_ULTIMA_NSU,0) AS NR_NSU FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & Variaveis.Cd_Serie_SAT_CFe & ")" & _
                                       " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")" & _
                                       " AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"
                    End Select

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, _DataSet, _Sql)

                    _Sql = String.Empty

                    If .RecordCount > 0 Then

                        st_Status.Text = "Aguarde... Gerando NSU."

                        ' GETDATE() stamps the NSU with the database server's clock, not the
                        ' PDV's.
                        Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET NR_NSU = " & .Fields("NR_NSU").Value + 1 & ", DT_GERACAO_NSU = GETDATE() WHERE (CD_PDV = " & CLng(st_PDV.Text) & ")")

                        st_Status.Text = "Aguarde... Atualizando Última NF Emitida."

                        Select Case Variaveis.Codigo_Modelo_Impressora
                            Case ModeloImpressora.Nfce

                                Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NSU = " & .Fields("NR_NSU").Value + 1 & " WHERE (CD_SERIE = " & Variaveis.Cd_Serie_NFCe & ")" & _
                                                                     " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")" & _
                                                                     " AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")")
                            Case ModeloImpressora.SatCfe,
                                 12

                                Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NSU = " & .Fields("NR_NSU").Value + 1 & " WHERE (CD_SERIE = " & Variaveis.Cd_Serie_SAT_CFe & ")" & _
                                       " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")" & _
                                       " AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")")

                        End Select

                    Else

                        ' Reaching this branch returns 0, but the note number written in the first
                        ' step stays on the PDV and series rows.
                        MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                        _Retorno = 0

                    End If

                    .Close()
                End With
            End If

            ' GravarMD5 then runs on every path that did not throw, including when _Retorno is 0.
            _DataSet = Nothing
            _Sql = Nothing

            'Grava o MD5 deste lançamento para evitar alterações e fraudes.
            Call GravarMD5(String.Format("CD_PDV = {0}", CLng(st_PDV.Text)),
                           "TBL_PDV", "")

            Documento_NotaFiscal_Numero_NFCe_SAT_CFe = _Retorno

        Catch ex As Exception
            ' Any exception ends here with 0 after Trata_Erros reports it.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            ' Any exception ends here with 0 after Trata_Erros reports it.
            _Retorno = 0
            Documento_NotaFiscal_Numero_NFCe_SAT_CFe = _Retorno
        End Try
    End Function

    ''' <summary>
    ''' Returns False when the customer code is not numeric or the limit is exceeded. Returns True
    ''' when the payment method does not require checking or the balance covers the sale. An
    ''' exception leaves the default False.
    ''' </summary>
    Public Function Verifica_Limite_Credito() As Boolean
        Try

            If Not IsNumeric(txt_Cliente.Text) Then

                Verifica_Limite_Credito = False

            Else

                Dim _Retorno As Boolean = True

                ' Keeps the code before " - ", so "3 - CARTAO" gives "3"; text without the
                ' separator is used whole.
                Variaveis.Cd_Forma_Pagamento = Split(cmb_FormaPagamento.Text, " - ")(0)

                st_Status.Text = "Aguarde... Pesquisando se usa Verificação Crédito."

                'VERIFICA SE É USADO VERIFICAÇÃO DE LIMITE DE CREDITO E SALDO.
                If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name,
                                            "X_VERIFICA_CREDITO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                            "CD_FORMA_PAGAMENTO = " & Variaveis.Cd_Forma_Pagamento, "", "", False)) Then

                    ' Reached only when X_VERIFICA_CREDITO is true for the payment method;
                    ' otherwise _Retorno stays True.
                    st_Status.Text = "Aguarde... Verificando Limite de Crédito."

                    Dim _Vl_Limite As String = "0"
                    Dim _Vl_Documentos As String = "0"
                    Dim _Vl_Cheques As String = "0"

                    Dim _DatsetLimiteCredito As New System.Data.DataSet

                    ' Only the first row of each of the three named tables is read: the limit,
                    ' then the open instalment balance, then the cheque balance.
                    _DatsetLimiteCredito = Get_Saldo_Limite_Credito(txt_Cliente.Text)

                    If _DatsetLimiteCredito.Tables.Count > 0 Then

                        If _DatsetLimiteCredito.Tables("TBL_ANALISE_CREDITO").Rows.Count > 0 Then

                            _Vl_Limite = _DatsetLimiteCredito.Tables("TBL_ANALISE_CREDITO").Rows(0).Item("VL_LIMITE").ToString

                            ' A DBNull value becomes an empty string through ToString, which
                            ' IsNumeric rejects, so a missing limit counts as 0.
                            If Not IsNumeric(_Vl_Limite) Then _Vl_Limite = "0"

                        End If

                        ' A limit of 0 or less skips all checks, so customers without a configured
                        ' limit are approved.
                        If CDbl(_Vl_Limite) > 0 Then

                            If _DatsetLimiteCredito.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS").Rows.Count > 0 Then

                                _Vl_Documentos = _DatsetLimiteCredito.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS").Rows(0).Item("VL_SALDO").ToString

                                If Not IsNumeric(_Vl_Documentos) Then _Vl_Documentos = "0"

                            End If

                            If _DatsetLimiteCredito.Tables("SEL_FINANCEIRO_CHEQUES_RECEBIDOS").Rows.Count > 0 Then

                                _Vl_Cheques = _DatsetLimiteCredito.Tables("SEL_FINANCEIRO_CHEQUES_RECEBIDOS").Rows(0).Item("VL_SALDO").ToString

                                If Not IsNumeric(_Vl_Cheques) Then _Vl_Cheques = "0"

                            End If

                            ' Example: limit 1000, documents 600 and cheques 150 give Vl_Saldo
                            ' 250. A total of 300 leaves -50 and is refused, a total of 200 leaves
                            ' 50 and passes, and a total of exactly 250 leaves 0 and is refused.
                            ' Vl_Saldo is a form-level field, so the value remains set after this
                            ' method.
                            Vl_Saldo = CDbl(_Vl_Limite) - (CDbl(_Vl_Documentos) + CDbl(_Vl_Cheques))

                            If Not IsNumeric(Vl_Saldo) Then Vl_Saldo = "0"

                            If CDbl(_Vl_Limite) > 0 Then

                                ' The first branch covers debt that already uses the whole limit;
                                ' the second covers a sale that would use up the remaining
                                ' balance.
                                If CDbl(Vl_Saldo) <= 0 Then

                                    MsgBox("LIMITE DE CRÉDITO INSUFICIENTE!" & vbCrLf & vbCrLf & "LIMITE DE CRÉDITO: " & vbTab & Format(CDbl(_Vl_Limite), "STANDARD") & vbCrLf &
                                           "SALDO ATUAL: " & vbTab & Format(CDbl(Vl_Saldo), "STANDARD"),
                                            MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                                    _Retorno = False

                                ElseIf (CDbl(Vl_Saldo) - Convert.ToDouble(Vl_Total)) <= 0 Then

                                    MsgBox("LIMITE DE CRÉDITO INSUFICIENTE!" & vbCrLf & vbCrLf & "LIMITE DE CRÉDITO: " & vbTab & Format(CDbl(_Vl_Limite), "STANDARD") & vbCrLf &
                                           "SALDO ATUAL: " & vbTab & Format(CDbl(Vl_Saldo), "STANDARD"),
                                            MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                                    _Retorno = False

                                End If

                            End If

                        End If

                    End If

                    ' Clear empties the tables before the reference is dropped.
                    _DatsetLimiteCredito.Clear()
                    _DatsetLimiteCredito = Nothing

                    _Vl_Limite = Nothing
                    _Vl_Documentos = Nothing
                    _Vl_Cheques = Nothing

                    _DatsetLimiteCredito = Nothing

                End If

                ' The status resets only on the non-exception path where the customer code was
                ' numeric.
                st_Status.Text = "Pronto."

                Verifica_Limite_Credito = _Retorno

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Multiplies quantity by unit price. When calcularComprecisao is False, the raw product is
    ''' returned as text without the two-decimal cut.
    ''' </summary>
    Private Function Set_Total_Item(Nr_Quantidade As String, Vl_Unitario As String, Optional X_Arredonda As Boolean = False, Optional calcularComprecisao As Boolean = True) As String
        Try
            Dim Vl_Total As String = String.Empty
            Dim _Retorno As String = String.Empty
            If (calcularComprecisao = False) Then
                Return CDbl(Nr_Quantidade) * CDbl(Vl_Unitario)
            End If
            ' CalcularValorComPrecisao's result is handled as text and split on the comma to
            ' inspect its decimal digits.
            Vl_Total = CalcularValorComPrecisao(CDbl(Nr_Quantidade) * CDbl(Vl_Unitario))
            Dim spt = Split(Vl_Total, ",")
            ' spt(1).Length > 2 checks the count of decimal digits. So "12,345" is cut to
            ' "12,34" and "12,001" to "12,00", while "12,02" is kept. The cut truncates, never
            ' rounds, and it assumes a comma decimal separator.
            If (spt.Length > 1) AndAlso (spt(1).Length > 2) Then
                _Retorno = spt(0) & "," & Mid(spt(1), 1, 2)
            Else
                _Retorno = Vl_Total
            End If

            Return _Retorno

        Catch ex As Exception
            ' Non-numeric input makes CDbl throw, so callers receive an empty string instead of a
            ' total.
            Set_Total_Item = ""
        End Try
    End Function

    ''' <summary>
    ''' Shows the message only when X_Exibir_Msg_Produto_Nao_Localizado is enabled; otherwise the
    ''' call does nothing.
    ''' </summary>
    Private Sub Set_Mensagem(Mensagem As String, Estilo As MsgBoxStyle)
        Try
            If Variaveis.X_Exibir_Msg_Produto_Nao_Localizado Then
                MsgBox(Mensagem, Estilo, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Searches Vetor_Forma_Pagamento_ECF for the given name. Returns True on the first match and
    ''' False when there is no match or an exception occurs.
    ''' </summary>
    Private Function Get_Forma_Pagamento_ECF(Ds_Forma_Pagamento_ECF As String, X_PreVenda As Boolean, X_Exibir_Mensagem As Boolean) As Boolean
        Dim Tem_Forma As Boolean = False
        Try

            Select Case Variaveis.Codigo_Modelo_Impressora
                ' These models need an exact, case-sensitive match, as the message below asks:
                ' "Dinheiro" does not match "DINHEIRO".
                Case ModeloImpressora.Pririro,
                     4,
                     6,
                     8,
                     10

                    For I As Integer = 0 To Vetor_Forma_Pagamento_ECF.Length - 1

                        If Vetor_Forma_Pagamento_ECF(I) = Ds_Forma_Pagamento_ECF Then

                            Tem_Forma = True

                            Exit For

                        End If

                    Next

                ' Every other model compares upper-cased text, so "Dinheiro" matches "DINHEIRO".
                Case Else
                    For I As Integer = 0 To Vetor_Forma_Pagamento_ECF.Length - 1

                        If Vetor_Forma_Pagamento_ECF(I).ToUpper = Ds_Forma_Pagamento_ECF.ToUpper Then

                            Tem_Forma = True

                            Exit For

                        End If

                    Next
            End Select

            ' Pre-sales never show the message, and other callers can suppress it with
            ' X_Exibir_Mensagem; the return value is the same either way.
            If (Not X_PreVenda) Then
                If X_Exibir_Mensagem AndAlso Not Tem_Forma Then
                    MsgBox("FORMA DE PAGAMENTO NÃO CADASTRADA NA IMPRESSORA FISCAL!" & vbCrLf + vbCrLf +
                           "ACESSE O EMPRESARIAL, VERIFIQUE E AJUSTE NO CADASTRO DE FORMAS DE PAGAMENTO O CAMPO Nome no Cupom Fiscal" & vbCrLf &
                           "DEIXANDO IGUAL A DESCRIÇÃO DA IMPRESSORA FISCAL DISTINGUINDO AS LETRAS MAIÚSCULAS E MINUSCULAS NA DESCRIÇÃO!",
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                End If
            End If

            Get_Forma_Pagamento_ECF = Tem_Forma

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Copies the PDV's manually entered note number into
    ''' Mensagem_Numero_NF_Informada_Manualmente_PDV. The field keeps its previous value when the
    ''' row is missing or the column is null.
    ''' </summary>
    Private Sub Get_Nro_NF_Manual(ByRef Cd_PDV As String)
        Try
            st_Status.Text = "AGUARDE... PESQUISANDO NÚMERO DA NOTA INFORMADA MANUALMENTE."

            Dim _DataSet As New ADODB.RecordsetClass
            Dim _Sql As String = String.Empty

            With _DataSet
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor again, so RecordCount is exact.
                .CursorLocation = 3

                _Sql = "SELECT NR_NOTA_EMITIDA_MANUAL FROM DBO.TBL_PDV WHERE DBO.TBL_PDV.CD_PDV = " & CLng(Cd_PDV)

                Do
                    Try
                        ' The ADO values are a dynamic cursor (2), read-only lock (1) and unknown
                        ' command type (-1).
                        .Open(_Sql, System.Reflection.Missing.Value, 2, 1, -1)
                        Exit Do
                    Catch ex As Exception
                        ' Retries the open while Get_DeadLock returns True and stops as soon as it
                        ' returns False or the open succeeds.
                        If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message) Then Exit Do
                    End Try
                Loop

                _Sql = String.Empty

                If .RecordCount > 0 Then
                    If Not IsDBNull(.Fields("NR_NOTA_EMITIDA_MANUAL").Value) Then _
                                    Mensagem_Numero_NF_Informada_Manualmente_PDV = .Fields("NR_NOTA_EMITIDA_MANUAL").Value
                End If

                ' Closes the recordset before the field is used elsewhere; the reference itself is
                ' released when the method ends.
                .Close()

                _Sql = Nothing
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
