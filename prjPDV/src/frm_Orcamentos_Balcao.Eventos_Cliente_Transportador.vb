' Handles the focus, key and validation events for the due date, status, client, freight, carrier
' and other-values fields of the counter quote form. A code field's GotFocus and LostFocus call
' ComFocus and SemFocus. Its KeyPress filters the typed key. The search key Cd_Campo_Pesq in
' KeyDown opens a lookup window: frm_Nome is set to the form name plus a field suffix, then
' Centra_Pesquisa is called. Validating runs the typed code against the shared CnBanco connection,
' fills the description label and reports through the main form's ErrorProvider. A client, freight
' or carrier code that is not found cancels validation, while status only marks the field. Text
' equal to txt_DescCampo skips the lookup, and exceptions go to Trata_Erros.
Imports ADODB
Imports System.ComponentModel

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "Variaveis Locais"

    ' PARAMETROS DA APLICAAO

#End Region

#Region "Eventos Txt_DtVencimento"

    ''' <summary>
    ''' Checks the due date in two steps: Format_Data must accept the text, and then it is compared
    ''' with the emission date. A blank field is an error only while X_Validar_Vencimento is set.
    ''' </summary>
    Private Sub ed_DtVencimento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtVencimento.Validating
        Try
            If Trim(txt_DtVencimento.Text) <> "" Then
                ' A False from Format_Data cancels, so focus stays in the field until the date is
                ' accepted.
                If CBool(Format_Data(txt_DtVencimento, txt_DtVencimento.Text)) = False Then
                    e.Cancel = True

                    Exit Sub
                Else
                    ' Any earlier mark is cleared first, so the field only carries the ordering
                    ' error below when it applies now.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "")

                    ' The comparison runs only when both texts parse as dates. An emission date
                    ' that is empty or unparsed skips the check.
                    If IsDate(txt_DtEmissao.Text) And IsDate(txt_DtVencimento.Text) Then
                        ' An emission date later than the due date is marked but not cancelled.
                        ' With emission 10/05 and due 05/05 the mark is set, yet focus may still
                        ' leave the field.
                        If CDate(txt_DtEmissao.Text) > CDate(txt_DtVencimento.Text) Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento não pode ser Menor que a Data de Emissão.")
                        End If
                    End If
                End If
            Else
                ' Blank or space-only text never passes IsDate, so with the flag on this branch
                ' always marks the field as required.
                If X_Validar_Vencimento = True Then
                    If IsDate(txt_DtVencimento.Text) = False Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento é Obrigatório.")
                    End If
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "")
                End If
            End If


        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Eventos ed_Status"

    Private Sub ed_Status_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Status.GotFocus
        ComFocus(ed_Status, "Código do Status.", 1)
    End Sub

    Private Sub ed_Status_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Status.LostFocus
        SemFocus(ed_Status, 1)
    End Sub

    Private Sub ed_Status_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_Status.KeyPress
        ' Each typed key is replaced by what Numeros returns for its character code.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Looks up the status code and shows its description in lbl_Status. Non-numeric or empty text
    ''' clears both the label and the mark without a lookup.
    ''' </summary>
    Private Sub ed_Status_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ed_Status.Validating
        Try
            If IsNumeric(ed_Status.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Status."
                ' DoEvents lets the status bar text repaint before the query blocks.
                Application.DoEvents()

                Dim X_RecordSet As New Recordset
                Dim X_Comando As String

                With X_RecordSet
                    .ActiveConnection = CnBanco
                    ' A client-side cursor gives RecordCount the real row count, so the zero test
                    ' below is reliable.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    X_Comando = "SELECT CD_STATUS, DS_STATUS FROM DBO.TBL_STATUS WHERE CD_STATUS = " & ed_Status.Text

                    ' Opened through Abrir_RecordSet, unlike the other lookups in this file, which
                    ' retry through Get_DeadLock.
                    Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, X_RecordSet, X_Comando)

                    X_Comando = String.Empty

                    ' An unknown status only marks the field and clears the label. It does not
                    ' cancel, so focus may leave.
                    If .RecordCount = 0 Then
                        lbl_Status.Text = ""
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Nenhum Status com este Código")
                    Else
                        lbl_Status.Text = .Fields("DS_STATUS").Value
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
                    End If

                    .Close()
                    X_RecordSet = Nothing
                End With
            Else
                lbl_Status.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Eventos txt_Cliente"

    Private Sub txt_Cliente_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cliente.GotFocus
        ComFocus(txt_Cliente, "Código do Cliente.", 1)
    End Sub

    Private Sub txt_Cliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cliente.LostFocus
        SemFocus(txt_Cliente, 1)
    End Sub

    Private Sub txt_Cliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Cliente.KeyPress
        ' Unlike the other code fields, keys go through Letras instead of Numeros. Validating
        ' treats non-numeric text by opening the client search.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Cliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Cliente.KeyDown
        Try
            ' The configured search key opens the same lookup as the client button.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Cliente_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the client code or document number into the client record. It fills the client
    ''' labels and then runs the client-dependent steps: last-sale check, default data, open titles
    ''' and advances.
    ''' </summary>
    Private Sub txt_Cliente_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cliente.Validating
        Try
            ' An empty client is marked as required but not cancelled, so focus may still leave.
            If txt_Cliente.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                lbl_Cliente.Text = ""
            ElseIf txt_Cliente.Text = txt_DescCampo Then
                ' Text equal to txt_DescCampo is taken as unchanged and skips the whole lookup.
                Exit Sub
            Else
                If IsNumeric(txt_Cliente.Text) = True Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cliente."
                    Application.DoEvents()

                    Dim X_Comando As String
                    Dim X_RecordSet As New Recordset
                    Dim X_Filtro_Empresa_Filial As String

                    With X_RecordSet
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' Accepts only active records flagged as clients. The typed text is
                        ' matched against the entity code or the unformatted CPF/CNPJ, so
                        ' "12345678000199" finds a client by either column. The branch filter from
                        ' Get_Filtro_Entidade_Filial is then appended.
                        X_Filtro_Empresa_Filial = "(X_CLIENTE = 1)" &
                                                  " AND (X_ATIVO = 1)" &
                                                  " AND (CD_ENTIDADE = " & txt_Cliente.Text & " OR NR_CPFCNPJ_SEM_FORMATO = '" & txt_Cliente.Text & "')" &
                                                  Get_Filtro_Entidade_Filial(Me)

                        '** VENDEDORES
                        If Variaveis.Codigo_Usuario_Vendedor > 0 Then
                            ' When the logged user is a seller, the filter is narrowed further by
                            ' Verifica_Vendedores_Entidade.
                            X_Filtro_Empresa_Filial &= Verifica_Vendedores_Entidade()
                        End If

                        X_Comando = "SELECT CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, DS_CIDADE, DS_UF, X_EXIBIR_HISTORICO_MOVIMENTACAO, ISNULL(NR_IE,'') AS NR_IE, NR_CPFCNPJ, DS_OBS, NR_DDD, NR_TELEFONE FROM DBO.SEL_CLIENTES WHERE " & X_Filtro_Empresa_Filial

                        ' Retries the open while Get_DeadLock returns True. On False the loop
                        ' leaves the recordset closed, RecordCount then raises and the outer Catch
                        ' reports it.
                        Do
                            Try
                                .Open(X_Comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                Exit Do
                            Catch ex_Open As Exception
                                If Get_DeadLock(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex_Open.Message & vbNewLine & "Comando: " & X_Comando) = False Then
                                    Exit Do
                                End If
                            End Try
                        Loop

                        X_Comando = String.Empty

                        If .RecordCount = 0 Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Nenhum Registro com este Código")
                            ' A client that is not found cancels, holding focus until a valid code
                            ' or document is entered.
                            e.Cancel = True
                        Else
                            ' The text is overwritten with CD_ENTIDADE, so a document number typed
                            ' by the user becomes the client code used by every later step.
                            txt_Cliente.Text = .Fields("CD_ENTIDADE").Value
                            lbl_Cliente.Text = .Fields("DS_ENTIDADE").Value
                            lbl_Cliente_Nome.Text = .Fields("DS_ENTIDADE").Value
                            lbl_Cliente_Fantasia.Text = .Fields("DS_FANTASIA").Value.ToString
                            If IsDBNull(.Fields("NR_DDD").Value) = False Then
                                ' Phone parts are appended only when present. With NR_DDD null and
                                ' NR_TELEFONE "5555-0000" the label reads "NAME 5555-0000", with
                                ' no parentheses.
                                lbl_Cliente.Text = lbl_Cliente.Text & " (" & .Fields("NR_DDD").Value & ")"
                            End If
                            If IsDBNull(.Fields("NR_TELEFONE").Value) = False Then
                                lbl_Cliente.Text = lbl_Cliente.Text & " " & .Fields("NR_TELEFONE").Value
                            End If
                            ' Completes the summary label with CNPJ, state registration (NR_IE,
                            ' returned as '' when null by the query), city and state.
                            lbl_Cliente.Text = lbl_Cliente.Text & "  CNPJ: " & .Fields("NR_CPFCNPJ").Value & "  INSC. ESTADUAL: " & .Fields("NR_IE").Value & "  -  " & .Fields("DS_CIDADE").Value & "/" & .Fields("DS_UF").Value

                            Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")

                            ' The last-sale check runs only while
                            ' X_Bloquear_Lcto_Dias_Venda_Vencido is False, using
                            ' Nr_Dias_Verificar_Ultima_Venda as the day window.
                            If X_Bloquear_Lcto_Dias_Venda_Vencido = False Then
                                Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)
                            End If

                            ' Client defaults are loaded before the pending-titles check, which
                            ' reads txt_FrPagto.Text as it stands after this call.
                            Call Get_Dados_Padrao_Cliente()

                            '** PENDENCIAS FINANCEIRAS
                            If X_Exibir_Pendecia_Financeira_Orcamentos = True Then
                                ' Lists the client's receivable titles with a positive balance,
                                ' ordered by due date, only when the quote setting asks for it.
                                Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True)
                            End If

                            '** ADIANTAMENTOS
                            If X_Exibir_Adiantamento_Cliente = True Then
                                Call Verifica_Valor_Adiantamento(CInt(txt_Cliente.Text))
                            End If
                        End If

                        .Close()
                    End With

                    X_RecordSet = Nothing
                Else
                    If txt_Cliente.Text <> "" Then
                        ' frm_Nome tells the search form which field to return its choice to. Here
                        ' it is the client field of this form.
                        frm_Nome = Me.Name & "_Cliente"

                        ' The search opens with the typed non-numeric text still in the field, and
                        ' the field is read again after it closes.
                        Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

                        ' A search closed without a choice leaves non-numeric text, which is
                        ' cleared and marked as required.
                        If IsNumeric(txt_Cliente.Text) = False Then 'Cliente Não Cadastrado
                            txt_Cliente.Text = ""
                            lbl_Cliente.Text = ""
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                        Else
                            ' A client chosen in the search gets the same follow-up steps as a
                            ' code typed and found above.
                            If X_Bloquear_Lcto_Dias_Venda_Vencido = False Then
                                Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)
                            End If

                            Call Get_Dados_Padrao_Cliente()

                            '** PENDENCIAS FINANCEIRAS
                            If X_Exibir_Pendecia_Financeira_Orcamentos = True Then
                                Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True)
                            End If

                            '** ADIANTAMENTOS
                            If X_Exibir_Adiantamento_Cliente = True Then
                                Call Verifica_Valor_Adiantamento(CInt(txt_Cliente.Text))
                            End If
                        End If
                    Else
                        lbl_Cliente.Text = ""
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Fornecedor é Obrigatório.")
                    End If
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the client search directly. If a numeric code is left in the field, the last-sale
    ''' check and client defaults run. Pending titles and advances are not checked on this path.
    ''' </summary>
    Private Sub btn_Cliente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Cliente.Click
        Try
            frm_Nome = Me.Name & "_Cliente"

            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

            If IsNumeric(txt_Cliente.Text) = True Then
                If X_Bloquear_Lcto_Dias_Venda_Vencido = False Then
                    Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)
                End If

                Call Get_Dados_Padrao_Cliente()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Eventos txt_Frete"

    Private Sub txt_Frete_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Frete.GotFocus
        ComFocus(txt_Frete, "Código do Frete.", 1)
    End Sub

    Private Sub txt_Frete_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Frete.LostFocus
        SemFocus(txt_Frete, 1)
    End Sub

    Private Sub txt_Frete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Frete.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Frete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Frete.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Frete_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the freight code and fills lbl_Frete. Empty or non-numeric text is only marked as
    ''' required, while an unknown numeric code also cancels.
    ''' </summary>
    Private Sub txt_Frete_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Frete.Validating
        Try
            If txt_Frete.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
                lbl_Frete.Text = ""
            ElseIf txt_Frete.Text = txt_DescCampo Then
                Exit Sub
            Else
                If IsNumeric(txt_Frete.Text) = True Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Frete."
                    Application.DoEvents()

                    Dim X_Comando As String
                    Dim X_RecordSet As New Recordset

                    With X_RecordSet
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        X_Comando = "SELECT DS_FRETE FROM DBO.TBL_FRETES WHERE CD_FRETE = " & txt_Frete.Text

                        ' Same Get_DeadLock retry as the client lookup. A False return leaves the
                        ' recordset closed and the error reaches the outer Catch.
                        Do
                            Try
                                .Open(X_Comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                Exit Do
                            Catch ex_Open As Exception
                                If Get_DeadLock(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex_Open.Message & vbNewLine & "Comando: " & X_Comando) = False Then
                                    Exit Do
                                End If
                            End Try
                        Loop

                        X_Comando = String.Empty

                        If .RecordCount = 0 Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Nenhum Registro com este Código")
                            e.Cancel = True
                        Else
                            lbl_Frete.Text = .Fields("DS_FRETE").Value
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "")
                        End If

                        .Close()
                    End With

                    X_RecordSet = Nothing
                Else
                    lbl_Frete.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Frete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Frete.Click
        Try
            frm_Nome = Me.Name & "_Frete"

            ' Freight uses the generic search form, with an empty second argument instead of a
            ' form name.
            Centra_Pesquisa(frm_PesqPadrao, "")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Eventos txt_Transportador"

    Private Sub txt_Transportador_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador.GotFocus
        ComFocus(txt_Transportador, "Código do Transportador.", 1)
    End Sub

    Private Sub txt_Transportador_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador.LostFocus
        SemFocus(txt_Transportador, 1)
    End Sub

    Private Sub txt_Transportador_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Transportador.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Transportador_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Transportador.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Transportador_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The carrier is optional: empty or non-numeric text clears the label and any mark, with no
    ''' error.
    ''' </summary>
    Private Sub txt_Transportador_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Transportador.Validating
        Try
            If txt_Transportador.Text = txt_DescCampo Then
                Exit Sub
            Else
                If IsNumeric(txt_Transportador.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Transportador."
                    Application.DoEvents()

                    Dim X_Comando As String
                    Dim X_RecordSet As New Recordset

                    With X_RecordSet
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' Accepts only entities flagged X_Transportador, with the same branch
                        ' filter as the client lookup.
                        X_Comando = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Transportador.Text & " AND X_Transportador = 1" & Get_Filtro_Entidade_Filial(Me)

                        Do
                            Try
                                .Open(X_Comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                Exit Do
                            Catch ex_Open As Exception
                                If Get_DeadLock(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex_Open.Message & vbNewLine & "Comando: " & X_Comando) = False Then
                                    Exit Do
                                End If
                            End Try
                        Loop

                        X_Comando = String.Empty

                        If .RecordCount = 0 Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "Nenhum Transportador com este Código")
                            ' An unknown carrier code cancels, keeping focus until a valid code is
                            ' entered or the field is cleared.
                            e.Cancel = True
                        Else
                            lbl_Transportador.Text = .Fields("DS_ENTIDADE").Value
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
                        End If

                        .Close()
                    End With

                    X_RecordSet = Nothing
                Else
                    lbl_Transportador.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Transportador_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Transportador.Click
        Try
            frm_Nome = Me.Name & "_Transportador"

            Centra_Pesquisa(frm_PesqEntidades, "frm_Transportador")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Eventos txt_VlOutras"

    Private Sub txt_VlOutras_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlOutras.KeyPress
        ' Verifica_Itens decides whether the key is discarded. The key itself is still passed
        ' through NumerosD with the field's current text.
        e.Handled = Verifica_Itens()
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlOutras_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlOutras.LostFocus
        SemFocus(txt_VlOutras, 1)
    End Sub

    ''' <summary>
    ''' Reformats the form's values through Formata_Campos after editing, unless the text equals
    ''' txt_DescCampo.
    ''' </summary>
    Private Sub txt_VlOutras_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlOutras.Validating
        Try
            If txt_VlOutras.Text = txt_DescCampo Then
                Exit Sub
            End If

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Only GotFocus is handled for txt_VlUnitario in this file. It shows the field hint through
    ''' ComFocus with 0 as the last argument, where the code fields here pass 1.
    ''' </summary>
    Private Sub txt_VlUnitario_GotFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.GotFocus
        ComFocus(txt_VlUnitario, "Valor Unitário.", 0)
    End Sub

End Class
