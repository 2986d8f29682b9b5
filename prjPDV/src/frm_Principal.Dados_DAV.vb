' Loads the header data of a DAV (a budget) or a DAV-OS (a service order) into the shared
' `Variaveis` fields and the form's discount and freight fields. It also checks the fiscal status
' of the last NFC-e or CF-e issued by this PDV before a cancellation or another action, and
' handles cancelling an item. It fills the table of payment-method descriptions held by the fiscal
' printer. Each routine reads `Cd_DAV`, `Cd_DAV_OS`, `CnBanco` or
' `Variaveis.Codigo_Modelo_Impressora`, set elsewhere on the form. Each one reports failures
' through `Trata_Erros` instead of letting them propagate.
Imports System.Text
Imports ADODB

Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.ViaCep

Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills the customer, UF, payment method, seller, discount, freight and import data from the
    ''' budget `Cd_DAV`. If the query returns no row, every one of those fields keeps its previous
    ''' value.
    ''' </summary>
    Private Sub Get_Dados_DAV()
        Try
            st_Status.Text = "Aguarde... Buscando Dados Cabeçalho DAV."
            ' Adds up the discounts already spread over the budget's items. ISNULL turns a budget
            ' with no items into 0, so the header discount is then used.
            Dim vlTotalDescontoRateado = retornarValorConsulta(Of Decimal)($"SELECT ISNULL(SUM(VL_DESCONTO_RATEADO),0) FROM TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = {Cd_DAV}", 0, False)

            ' The query's column aliases match the property names read below, such as
            ' `CodigoEntidade` and `ValorFrete`.
            Dim dav = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(GerarSqlBuscaOrcamento())
            If Not IsNothing(dav) Then

                Variaveis.Cd_Cliente = dav.CodigoEntidade
                Variaveis.Ds_Cliente = dav.NomeEntidade
                Variaveis.DS_UF_Entidade = dav.UF

                Variaveis.Cd_Forma_Pagamento = dav.CodigoFormaPagamento


                Variaveis.Cd_Vendedor = dav.CodigoVendedor
                ' A DAV carries no imported discount. Only the DAV-OS path sets
                ' `Vl_Desconto_Importado` to a value taken from the database.
                Vl_Desconto_Importado = 0
                ' The header discount is used only when no item carries a spread discount, so the
                ' same discount is not counted twice. Example: items with 5.00 spread in total
                ' give a `Vl_Desconto` of 0, while items with 0 take the header's `VL_DESCONTO`.
                Variaveis.Vl_Desconto = If(vlTotalDescontoRateado <= 0, dav.ValorDesconto, 0)

                ' Freight and "other" charges are added into one value. Example: a freight of
                ' 10.00 and other charges of 2.50 give a `Vl_Frete` of 12.50.
                Vl_Frete = CDbl(dav.ValorFrete) + CDbl(dav.ValorOutras)

                ' An import object that already exists is kept as it is. Only a missing one is
                ' built from the budget's customer document, address and UF.
                If IsNothing(Dados_Lancamento_Importar) Then
                    Me.Dados_Lancamento_Importar = New Dados_Importar_Cupom(dav.CpfCnpj, dav.CodigoEntidade, $"{dav.Endereco} {dav.Bairro}", dav.CodigoEntidade, dav.UF, False)
                End If

                ' A null indicating seller becomes an empty string, so code that reads this field
                ' later never sees Nothing.
                Variaveis.Cd_Vendedor_Indicador = If(IsNothing(dav.CodigoVendedorIndicador), "", dav.CodigoVendedorIndicador)

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the SELECT for the budget header. Both joins are INNER, so a budget whose entity has
    ''' no matching city row returns nothing, and `Get_Dados_DAV` then changes nothing.
    ''' </summary>
    Private Function GerarSqlBuscaOrcamento() As String
        Dim sql As StringBuilder = New StringBuilder()

        sql.AppendLine("SELECT TBL_ORCAMENTOS.CD_VENDEDOR AS CodigoVendedor,")
        sql.AppendLine("       TBL_ORCAMENTOS.CD_ENTIDADE AS CodigoEntidade,")
        sql.AppendLine("       DS_ENTIDADE AS NomeEntidade,")
        sql.AppendLine("       TBL_ORCAMENTOS.CD_FORMA_PAGAMENTO AS CodigoFormaPagamento,")
        sql.AppendLine("       VL_DESCONTO AS ValorDesconto,")
        sql.AppendLine("       VL_FRETE AS ValorFrete,")
        sql.AppendLine("       VL_OUTRAS AS ValorOutras,")
        sql.AppendLine("       TBL_ENDERECO_CIDADES.DS_UF AS UF,")
        sql.AppendLine("       NR_CPFCNPJ AS CpfCnpj,")
        sql.AppendLine("       DS_ENDERECO AS Endereco,")
        sql.AppendLine("       DS_BAIRRO AS Bairro,")
        sql.AppendLine("       TBL_ORCAMENTOS.CD_VENDEDOR_INDICADOR AS CodigoVendedorIndicador")
        sql.AppendLine("FROM TBL_ORCAMENTOS")
        sql.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_ORCAMENTOS.CD_ENTIDADE")
        sql.AppendLine("INNER JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE")
        sql.AppendLine($"WHERE CD_ORCAMENTO = {Cd_DAV}")

        Return sql.ToString()
    End Function


    ''' <summary>
    ''' Fills the customer, UF, payment method, imported discount and seller from the service-order
    ''' view, for order `Cd_DAV_OS`.
    ''' </summary>
    Private Sub Get_Dados_DAV_OS()
        Try
            st_Status.Text = "Aguarde... Buscando Dados Cabeçalho DAV-OS."

            Dim TQuery As New ADODB.RecordsetClass, SQL As String = String.Empty


            With TQuery
                .ActiveConnection = CnBanco
                ' A client-side cursor is needed so that `RecordCount` below returns the real row
                ' count.
                .CursorLocation = CursorLocationEnum.adUseClient


                SQL = "SELECT CD_VENDEDOR, CD_CLIENTE, DS_CLIENTE, CD_FORMA_PAGAMENTO, VL_DESCONTO, DS_UF_CLIENTE FROM DBO.SEL_ORDEM_SERVICO WITH (NOLOCK) WHERE CD_ORDEM = " & Cd_DAV_OS

                ' Retries the open for as long as `Get_DeadLock` returns True for the error it is
                ' given. Any other result ends the loop without the recordset being opened.
                Do
                    Try
                        .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly, -1)
                        Exit Do
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message) = False Then
                            Exit Do
                        End If
                    End Try
                Loop

                SQL = String.Empty


                If .RecordCount > 0 Then

                    Variaveis.Cd_Cliente = .Fields("CD_CLIENTE").Value
                    Variaveis.Ds_Cliente = .Fields("DS_CLIENTE").Value
                    Variaveis.DS_UF_Entidade = .Fields("DS_UF_CLIENTE").Value

                    Variaveis.Cd_Forma_Pagamento = .Fields("CD_FORMA_PAGAMENTO").Value
                    ' Unlike the DAV path, the order's discount is stored as an imported discount,
                    ' and `Vl_Desconto` is left untouched.
                    Vl_Desconto_Importado = .Fields("VL_DESCONTO").Value

                    ' When the order has no seller, the seller becomes the entity code of the
                    ' current branch. That code is read from `TBL_EMPRESAS_FILIAIS` using the
                    ' current company and branch codes.
                    If Not IsDBNull(.Fields("CD_VENDEDOR").Value) Then
                        Variaveis.Cd_Vendedor = .Fields("CD_VENDEDOR").Value
                    Else
                        st_Status.Text = "Aguarde... Buscando Código Entidade Da Filial."
                        Variaveis.Cd_Vendedor = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ENTIDADE",
                                                     "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " &
                                                     Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)
                    End If


                End If
                .Close()
            End With
            SQL = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the last fiscal document of this PDV is in a state that allows the
    ''' requested action. With `X_Cancelar` True this is a cancellation, and otherwise it is the
    ''' normal flow. The result starts as False, so every case below that assigns nothing leaves it
    ''' False, and so does an exception caught at the end.
    ''' </summary>
    Public Function Verificar_Status_NFCe_SAT_CFe(ByVal Formulario As Form, ByVal Cod_Lancamento As String, ByVal X_Cancelar As Boolean) As Boolean
        Verificar_Status_NFCe_SAT_CFe = False
        ' A launch code that is not numeric ends the function at once with False.
        If IsNumeric(Cod_Lancamento) = False Then
            Exit Function
        End If

        Try
            st_Status.Text = "AGUARDE... CANCELANDO ESTOQUE."

            Dim TNFCe As ADODB.Recordset = New ADODB.RecordsetClass, SQL As String = ""

            With TNFCe
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                SQL = "SELECT CD_STATUS_NFE_RETORNO, DS_STATUS_NFE_RETORNO, NR_TIPO_NFE, X_CUPOM_CONTINGENCIA, CD_STATUS " &
                      "FROM DBO.SEL_PDV_PESQUISA_NFCE WHERE CD_PDV = " & CLng(Val(st_PDV.Text))

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TNFCe, SQL)

                SQL = String.Empty

                If .RecordCount > 0 Then

                    ' Records whether that document was issued in contingency, in the form field
                    ' `isContingencia`, before any status check is made.
                    If .Fields("X_CUPOM_CONTINGENCIA").Value = True Then
                        isContingencia = True
                    Else
                        isContingencia = False
                    End If

                    If Not IsDBNull(.Fields("CD_STATUS_NFE_RETORNO").Value) Then

                        ' In cancellation mode the outcome depends on the printer model and the
                        ' return code. NFC-e gives True for codes 101 and 100, and SAT and MFE
                        ' give True for 6010 and 6000. Any other code leaves False.
                        If X_Cancelar = True Then

                            Select Case Variaveis.Codigo_Modelo_Impressora
                                Case ModeloImpressora.Nfce
                                    If .Fields("CD_STATUS_NFE_RETORNO").Value = 101 Then
                                        Verificar_Status_NFCe_SAT_CFe = True
                                    Else
                                        If .Fields("CD_STATUS_NFE_RETORNO").Value <> 100 And
                                           .Fields("CD_STATUS_NFE_RETORNO").Value <> 101 Then

                                        Else
                                            Verificar_Status_NFCe_SAT_CFe = True
                                            MsgBox("STATUS NÃO PERMITE CANCELAMENTO!" & vbNewLine & vbNewLine &
                                                       "Status NFC-e: " & .Fields("CD_STATUS_NFE_RETORNO").Value & " - " & .Fields("DS_STATUS_NFE_RETORNO").Value, vbExclamation, My.Application.Info.Title)
                                        End If
                                    End If
                                Case ModeloImpressora.SatCfe
                                    If .Fields("CD_STATUS_NFE_RETORNO").Value = 6010 Then
                                        Verificar_Status_NFCe_SAT_CFe = True
                                    Else
                                        If .Fields("CD_STATUS_NFE_RETORNO").Value <> 6000 And
                                           .Fields("CD_STATUS_NFE_RETORNO").Value <> 6010 Then

                                        Else
                                            Verificar_Status_NFCe_SAT_CFe = True
                                        End If
                                    End If

                                Case ModeloImpressora.MfeCfe

                                    If .Fields("CD_STATUS_NFE_RETORNO").Value = 6010 Then
                                        Verificar_Status_NFCe_SAT_CFe = True
                                    Else
                                        If .Fields("CD_STATUS_NFE_RETORNO").Value <> 6000 And
                                           .Fields("CD_STATUS_NFE_RETORNO").Value <> 6010 Then

                                        Else
                                            Verificar_Status_NFCe_SAT_CFe = True
                                            MsgBox("STATUS NÃO PERMITE CANCELAMENTO!" & vbNewLine & vbNewLine &
                                                           "Status CF-e: " & .Fields("CD_STATUS_NFE_RETORNO").Value & " - " & .Fields("DS_STATUS_NFE_RETORNO").Value, vbExclamation, My.Application.Info.Title)
                                        End If

                                    End If
                            End Select

                        Else
                            ' Outside cancellation, only documents with `NR_TIPO_NFE` = 1 are
                            ' checked by status code. Any other type gives True straight away.
                            If .Fields("NR_TIPO_NFE").Value = 1 Then
                                Select Case Variaveis.Codigo_Modelo_Impressora
                                    Case ModeloImpressora.Nfce
                                        If .Fields("CD_STATUS_NFE_RETORNO").Value = 100 Then
                                            Verificar_Status_NFCe_SAT_CFe = True
                                        End If
                                    Case ModeloImpressora.SatCfe
                                        If .Fields("CD_STATUS_NFE_RETORNO").Value = 6000 Then
                                            Verificar_Status_NFCe_SAT_CFe = True
                                        End If
                                    Case ModeloImpressora.MfeCfe

                                        ' For MFE, a `CD_STATUS` of 4 is enough on its own to give
                                        ' True. Otherwise the return code must be 6000.
                                        If .Fields("CD_STATUS").Value = 4 Then
                                            Verificar_Status_NFCe_SAT_CFe = True
                                        Else

                                            If .Fields("CD_STATUS_NFE_RETORNO").Value = 6000 Then
                                                Verificar_Status_NFCe_SAT_CFe = True
                                            Else
                                                Return False
                                            End If
                                        End If

                                End Select
                            Else
                                Verificar_Status_NFCe_SAT_CFe = True
                            End If
                        End If
                    Else
                        ' No return code was recorded. Cancellation then gives True, while the
                        ' normal flow gives True only when the document type is 9.
                        If X_Cancelar = True Then
                            Verificar_Status_NFCe_SAT_CFe = True
                        Else

                            If Not IsDBNull(.Fields("NR_TIPO_NFE").Value) Then
                                If .Fields("NR_TIPO_NFE").Value = 9 Then
                                    Verificar_Status_NFCe_SAT_CFe = True
                                End If
                            End If


                        End If
                    End If

                End If
                TNFCe.Close()
                TNFCe = Nothing

            End With
            SQL = Nothing
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function


    ''' <summary>
    ''' The order matters: the cancel-item dialog must finish before the grid is reloaded and the
    ''' cupom total is recalculated. That way the grid and the total match the items that remain.
    ''' </summary>
    Private Sub Cancelar_Item()
        Try
            Call Centra_Pesquisa_Sem_Maximizar(frm_Cancelar_Item)
            Call Carrega_Grid()
            Call CalcularTotalCupom(True)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Fills `Vetor_Forma_Pagamento_ECF` with the payment-method descriptions of the current
    ''' printer model. It does nothing in read-only mode.
    ''' </summary>
    Public Sub Carrega_Formas_Pagamento_ECF()
        Try
            If X_Somente_Consulta = True Then Exit Sub


            Dim W_Contador As Long, Vl_Descricao As String = String.Empty, Dados_ECF As String = String.Empty
            W_Contador = 1

            ' Gives 21 slots, indexed 0 to 20. The fixed-width readers below fill exactly these
            ' slots.
            ReDim Vetor_Forma_Pagamento_ECF(20)


            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro 'BEMA
                    For i = 0 To Variaveis.ImpressoraECF.Informacao.FormasPagamento.Count - 1
                        Vl_Descricao = Trim(Variaveis.ImpressoraECF.Informacao.FormasPagamento(i).Descricao)
                        Vetor_Forma_Pagamento_ECF(i) = Vl_Descricao

                    Next i

                Case ModeloImpressora.Daruma  'DARUMA
                    ' The DLL writes into a buffer supplied by the caller, so the string is
                    ' pre-filled with spaces up to the size expected. The Epson, Elgin, Sweda and
                    ' USB cases below do the same.
                    Dados_ECF = Space(300)
                    Variaveis.iRetorno = rRetornarInformacao_ECF_Daruma(126, Dados_ECF)

                    If Variaveis.iRetorno <> 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If

                    For i As Integer = 0 To 20
                        ' Each description takes 15 characters in a row, so slot i starts at
                        ' position 1+15*i.
                        Vl_Descricao = Trim(Mid(Dados_ECF, W_Contador, 15))

                        If W_Contador = 1 Then
                            W_Contador = W_Contador + 15
                        Else
                            W_Contador = W_Contador + 15
                        End If

                        ' Reading stops at the first slot equal to this fill literal. Any later
                        ' slots keep whatever the ReDim left.
                        If Vl_Descricao = "ÿÿÿÿÿÿÿÿÿÿ" Then
                            Exit For
                        Else
                            Vetor_Forma_Pagamento_ECF(i) = Vl_Descricao
                        End If
                    Next

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'URANO

                    Dim Nr_Retorno As String = String.Empty

                    For I = 0 To 20
                        Call FiscNet_Limpa_Parametros()

                        ' Asks for the payment method at index I. Each call is preceded by
                        ' clearing the parameters, so no value carries over from the previous
                        ' index.
                        Call FiscNet_Obtem_Retornos(Nr_Retorno, "Carrega_Formas_Pagamento_ECF", _
                                             "LeMeioPagamento", "CodMeioPagamentoProgram", I, 4, True)


                        If Nr_Retorno <> Nothing Then
                            ' Keeps the fourth field of the `=`-separated reply and removes the
                            ' text "PermiteVinculado" from it. An empty reply leaves an empty
                            ' slot.
                            Nr_Retorno = Replace(Split(Nr_Retorno, "=")(3), "PermiteVinculado", "")
                            Vl_Descricao = Trim(Nr_Retorno)
                            Vetor_Forma_Pagamento_ECF(I) = Vl_Descricao
                        Else
                            Vetor_Forma_Pagamento_ECF(I) = ""
                        End If
                    Next


                    Nr_Retorno = Nothing


                Case ModeloImpressora.Epson 'EPSON
                    ' Epson records are 44 characters long, and the description starts at offset 3
                    ' and is 15 characters wide. Example: slot 2 reads characters 91 to 105.
                    W_Contador = 3
                    Dados_ECF = Space(881)
                    Variaveis.iRetorno = EPSON_Obter_Tabela_Pagamentos(Dados_ECF)

                    ' A non-zero return leaves the routine after reporting. The status text is
                    ' then not set to "Pronto.", and the same holds for the Elgin, Sweda and USB
                    ' cases below.
                    If Not (Variaveis.iRetorno = 0) Then
                        Call Epson_Verifica_iRetorno_Impressora("Carrega Formas de Pagamento ECF - EPSON_Obter_Tabela_Pagamentos")
                        Exit Sub
                    End If

                    For i = 0 To 20
                        Vl_Descricao = Trim(Mid(Dados_ECF, W_Contador, 15))
                        W_Contador = W_Contador + 44
                        Vetor_Forma_Pagamento_ECF(i) = Vl_Descricao
                    Next


                Case ModeloImpressora.ElginX5 'ELGIN
                    Dados_ECF = Space(3016)
                    Variaveis.iRetorno = Elgin_VerificaFormasPagamento(Dados_ECF)

                    If Not (Variaveis.iRetorno = 1) Then
                        Call Elgin_Verifica_iRetorno_Impressora("Carrega Formas de Pagamento ECF - Elgin_VerificaFormasPagamento")
                        Exit Sub
                    End If

                    For i = 0 To 20
                        ' Elgin records are 58 characters long, with a 16-character description at
                        ' the start. Example: slot 1 reads characters 59 to 74.
                        Vl_Descricao = Trim(Mid(Dados_ECF, W_Contador, 16))
                        W_Contador = W_Contador + 58
                        Vetor_Forma_Pagamento_ECF(i) = Vl_Descricao
                    Next


                    Dados_ECF = Nothing


                Case ModeloImpressora.Sweda 'SWEDA
                    Dados_ECF = Space(919)
                    Variaveis.iRetorno = ECF_VerificaFormasPagamentoMFD(Dados_ECF)

                    If Not (Variaveis.iRetorno = 1) Then
                        Call Sweda_Verifica_iRetorno_Impressora("Carrega Formas de Pagamento ECF - ECF_VerificaFormasPagamentoMFD")
                        Exit Sub
                    End If

                    For i = 0 To 20
                        ' Sweda records are 46 characters long, with a 16-character description at
                        ' the start. Example: slot 3 reads characters 139 to 154.
                        Vl_Descricao = Trim(Mid(Dados_ECF, W_Contador, 16))
                        W_Contador = W_Contador + 46
                        Vetor_Forma_Pagamento_ECF(i) = Vl_Descricao
                    Next


                Case ModeloImpressora.Nfce
                    ' For NFC-e the array is resized to the size of the payment list already
                    ' loaded, and that list is copied in. An empty list gives an empty array.
                    ReDim Vetor_Forma_Pagamento_ECF(Vetor_Forma_Pagamento.Count - 1)

                    For Z = 0 To Vetor_Forma_Pagamento.Count - 1
                        Vl_Descricao = Vetor_Forma_Pagamento(Z)
                        Vetor_Forma_Pagamento_ECF(Z) = Vl_Descricao
                    Next


                Case ModeloImpressora.PririroUsb 'BEMA
                    Dados_ECF = Space(3017)

                    Variaveis.iRetorno = Pririro_FI_VerificaFormasPagamento(Dados_ECF)

                    If Not (Variaveis.iRetorno = 1) Then
                        Call Pririro_Verifica_iRetorno_Impressora("Carrega Formas de Pagamento ECF - Pririro_FI_VerificaFormasPagamento", True)
                        Exit Sub
                    End If

                    ' The USB model uses the same 58-character record and 16-character description
                    ' as Elgin.
                    For i = 0 To 20
                        Vl_Descricao = Trim(Mid(Dados_ECF, W_Contador, 16))
                        W_Contador = W_Contador + 58
                        Vetor_Forma_Pagamento_ECF(i) = Vl_Descricao
                    Next

                    Dados_ECF = Nothing
                Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    ' SAT and MFE take their descriptions from the same list as NFC-e, since they
                    ' have no printer table to read.
                    ReDim Vetor_Forma_Pagamento_ECF(Vetor_Forma_Pagamento.Count - 1)

                    For Z = 0 To Vetor_Forma_Pagamento.Count - 1
                        Vl_Descricao = Vetor_Forma_Pagamento(Z)
                        Vetor_Forma_Pagamento_ECF(Z) = Vl_Descricao
                    Next
            End Select

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


End Class
