' Handlers on the counter-quote form check two typed codes against the database and turn a quote
' into a stock transfer request. Each code box works the same way: a search key in the box, or its
' button, opens a search form; Validating looks the code up, fills the label beside the box and
' flags errors through the main form's ErrorProvider. Gerar_Solicitacao_Transferencia reads the
' status box and the quote code in lbl_Cod. It writes one request header and its item rows inside
' a single transaction, and it cancels that transaction if anything fails. Progress appears in the
' main form's status bar, and Application.DoEvents makes each message show before the slow query
' that follows it.
Imports ADODB
Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    Private Sub txt_Status_Situacao_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Status_Situacao.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq does the same as clicking the search button
            ' beside the box.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Status_Situacao_Click(sender, e)
            End If
        Catch ex As Exception
            ' Errors are reported with the handler's name and this form's name, and are not
            ' rethrown, so a failure never reaches the key event's caller.
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    Private Sub txt_Status_Situacao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Status_Situacao.Validating
        Try
            Dim X_SQL As String

            ' When the box holds the same text as txt_DescCampo, the lookup is skipped and the
            ' label and error marker keep their state.
            If txt_Status_Situacao.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Only numeric text is looked up; any other text, including an empty box, clears the
            ' label and the error, and the box can still lose focus.
            If IsNumeric(txt_Status_Situacao.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Situação."
                Application.DoEvents()

                Dim Rst_Consulta As New ADODB.Recordset

                With Rst_Consulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The client-side cursor set above lets RecordCount report the true row count,
                ' which is then used to tell whether the code exists.
                X_SQL = "SELECT DS_STATUS FROM DBO.TBL_STATUS_ORDEM_SERVICO WHERE CD_STATUS = " & txt_Status_Situacao.Text
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Consulta, X_SQL)
                X_SQL = String.Empty

                With Rst_Consulta
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "Nenhum Registro com este Código.")

                        ' Setting Cancel keeps focus in the box until a valid code is typed or the
                        ' box is cleared.
                        e.Cancel = True
                    Else
                        frm_Principal.st_Status.Text = "Aguarde... Verificando se Utiliza Permissões Situação."
                        Application.DoEvents()

                        ' Permissions apply only to users who have at least one row in
                        ' TBL_USUARIOS_STATUS_SITUACOES; a user with no rows may use any status
                        ' that exists.
                        If Busca_Count("TBL_USUARIOS_STATUS_SITUACOES", "CD_CODUSUARIO = " & Codigo_Usuario) > 0 Then
                            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões Situação."
                            Application.DoEvents()
                            ' Example: a user with rows for statuses 2 and 5 who types 3 fails
                            ' this count, while a user with no rows at all skips this test.
                            If Busca_Count("TBL_USUARIOS_STATUS_SITUACOES", "CD_STATUS = " & txt_Status_Situacao.Text & " AND CD_CODUSUARIO = " & Codigo_Usuario) > 0 Then
                                lbl_Status_Situacao.Text = .Fields("DS_STATUS").Value

                                'LIMPAR MENSAGEM ERRO
                                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "")
                            Else
                                ' On a permission failure, the box and label are emptied rather
                                ' than the event cancelled, so the user can leave the field with
                                ' no status chosen.
                                txt_Status_Situacao.Text = ""
                                lbl_Status_Situacao.Text = ""

                                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "Usuário sem Permissão para Utilizar a Situação Informada.")
                            End If
                        Else
                            lbl_Status_Situacao.Text = .Fields("DS_STATUS").Value

                            'LIMPAR MENSAGEM ERRO
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "")
                        End If
                    End If

                    ' The recordset is closed only on paths that reach this point; an exception
                    ' jumps straight to the handler below.
                    .Close()
                End With

                Rst_Consulta = Nothing
            Else
                lbl_Status_Situacao.Text = ""

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    Private Sub btn_Status_Situacao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Status_Situacao.Click
        Try
            'ORIGEM PESQUISA
            frm_Nome = Me.Name & "_Status_Situacao_Orcamento"

            '********************************************************************************************
            'ABRE PESQUISA PERSONALIZADA
            '********************************************************************************************
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Status_Situacao")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Vendedor_Indicador_Venda.GotFocus
        ' The text passed here is the hint shown while the box has focus; SemFocus on LostFocus
        ' undoes the focus styling.
        Call ComFocus(txt_Vendedor_Indicador_Venda, "Código do Vendedor que Indicou a Venda.", 0)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Vendedor_Indicador_Venda.LostFocus
        Call SemFocus(txt_Vendedor_Indicador_Venda, 1)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyPress
        '************************************************************
        'APENAS NÚMEROS
        '************************************************************
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Vendedor_Indicador_Venda_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Works like the status lookup, but it opens the recordset directly so that it can retry on a
    ''' deadlock, and it does no permission check.
    ''' </summary>
    Private Sub txt_Vendedor_Indicador_Venda_Indicador_Venda_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Vendedor_Indicador_Venda.Validating
        Try
            Dim X_SQL As String

            If txt_Vendedor_Indicador_Venda.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()

                Dim Rst_Consulta As New ADODB.Recordset

                With Rst_Consulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The typed code goes straight into the SQL text, so the numeric test above is the
                ' only check on its form.
                X_SQL = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor_Indicador_Venda.Text
DeadLock:
                Try
                    ' When opening fails, Get_DeadLock receives the error and the command text; if
                    ' it returns True, control jumps back to the label and the same open is
                    ' attempted again.
                    Rst_Consulta.Open(X_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Catch ex As Exception
                    If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, ex.Message & vbNewLine & "Comando: " & X_SQL) Then
                        GoTo DeadLock
                    End If
                End Try
                X_SQL = String.Empty

                With Rst_Consulta
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "Nenhum Registro com este Código.")

                        e.Cancel = True
                    Else
                        lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_ENTIDADE").Value

                        'LIMPAR MENSAGEM ERRO
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")
                    End If

                    .Close()
                End With

                Rst_Consulta = Nothing
            Else
                ' Non-numeric text clears only the label; any error marker left by an earlier
                ' failed lookup stays until a later lookup succeeds.
                lbl_Vendedor_Indicador_Venda.Text = ""
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    Private Sub btn_Vendedor_Indicador_Venda_Click(sender As System.Object, e As System.EventArgs) Handles btn_Indicador_Venda.Click
        Try
            'ORIGEM PESQUISA
            frm_Nome = Me.Name & "_Vendedor_Indicador_Venda"

            '********************************************************************************************
            'ABRE PESQUISA PERSONALIZADA
            '********************************************************************************************
            frm_PesqEntidades.Text = "Pesquisa Vendedores"
            ' The caption is set before Centra_Pesquisa opens the shared entity search form, so
            ' that form shows the seller title this time.
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The two flags choose which items are copied and how much of each. With X_Sem_Estoque False,
    ''' every grouped item is copied in full. With it True, only items whose quantity is above stock
    ''' at the current branch are copied: the whole quantity, or just the shortfall when
    ''' X_Diferenca_Estoque is True.
    ''' </summary>
    Private Sub Gerar_Solicitacao_Transferencia(ByVal X_Sem_Estoque As Boolean,
                                                ByVal X_Diferenca_Estoque As Boolean)
        Dim X_Filial_Origem As String

        Dim Rst_Cad As New ADODB.Recordset
        Dim X_SQL As String

        Dim Dt_Agora As String

        Dim X_Cd_Solicitacao_Nova As Long

        Try
            ' An empty detail grid stops the method before any query or prompt.
            If dgv_Detalhamento.RowCount <= 0 Then : Exit Sub : End If

            ' The status test runs only when a numeric status is typed; with a blank status,
            ' generation carries on without it.
            If IsNumeric(txt_Status_Situacao.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Validação Situação Permite Gerar Solicitação TRF."
                Application.DoEvents()

                ' The X_PERMITE_SOLICITACAO_TRANSFERENCIA column of the chosen status must convert
                ' to True; any other value shows the warning and stops the method.
                If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "",
                                          "X_PERMITE_SOLICITACAO_TRANSFERENCIA",
                                          "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text, "", "", False)) Then
                    MsgBox("Situação do Lançamento não Permite Gerar Solicitação de Transferência!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Solicitação para o Orçamento Atual."
            Application.DoEvents()

            Dim X_Cod_Solicitacao As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "",
                                                                 "CD_SOLICITACAO",
                                                                 "TBL_COMPRAS_SOLICITACAO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
            ' A numeric result means a request already points at this quote, so each quote gets at
            ' most one request through this method.
            If IsNumeric(X_Cod_Solicitacao) Then
                MsgBox("Orçamento já Vinculado a Solicitação de Transferência Nr: " & X_Cod_Solicitacao, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If MsgBox("Confirma Gerar Solicitação de Transferência?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then : Exit Sub : End If

            X_SQL = ""

            frm_Principal.st_Status.Text = "Aguarde... Buscando Data Atual do Servidor."
            Application.DoEvents()

            ' The timestamp comes from the server, not the workstation, and is read once; the
            ' header and every item row get the same DT_ATUALIZACAO.
            Dt_Agora = Busca_DataHora_Servidor(4)
            X_Filial_Origem = String.Empty

            '*******************************************************************************************
            'BUSCAR CÓDIGO DA FILIAL ORIGEM
            '*******************************************************************************************
            Dim X_Cod_Filial_Origem As String = Buscar_Filial_Origem_Transferência()

            ' A numeric code from Buscar_Filial_Origem_Transferência is used as the source branch
            ' as it is; the CNPJ lookups below run only when it returns something else.
            If IsNumeric(X_Cod_Filial_Origem) Then
                X_Filial_Origem = X_Cod_Filial_Origem
            Else
                Dim X_Cryptografia As New Cryptografia
                Dim X_Cnpj_Empresa As String

                frm_Principal.st_Status.Text = "Aguarde... Buscando CNPJ Empresa."
                Application.DoEvents()

                'BUSCA CNPJ DA EMPRESA
                X_Cnpj_Empresa = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_CNPJCPF", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)
                ' The company CNPJ is stored encrypted, so it is decrypted before it is compared
                ' with the CNPJ column in SEL_EMPRESAS_FILIAIS.
                X_Cnpj_Empresa = X_Cryptografia.clsCrypto(X_Cnpj_Empresa, False) '**** DESCRIPTOGRAFAR ****

                frm_Principal.st_Status.Text = "Aguarde... Buscando Código Matriz."
                Application.DoEvents()

                '*******************************************************************************************
                'BUSCAR CÓDIGO FILIAL MATRIZ
                '*******************************************************************************************
                X_Filial_Origem = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "",
                                                     "CD_FILIAL",
                                                     "SEL_EMPRESAS_FILIAIS", "NR_CPFCNPJ = '" & X_Cnpj_Empresa & "'", "", "", False)
                ' When no branch matches the CNPJ, the fallback appends ORDER BY to the condition,
                ' so the company's branch with the lowest CD_FILIAL comes first in the result.
                If Not IsNumeric(X_Filial_Origem) Then
                    X_Filial_Origem = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "",
                                                         "CD_FILIAL",
                                                         "TBL_EMPRESAS_FILIAIS",
                                                         "CD_EMPRESA = " & Codigo_Empresa & " ORDER BY CD_FILIAL", "", "", False)
                End If
            End If

            ' X_Cd_Solicitacao_Nova stays 0 unless the header insert below runs; item rows copy
            ' whatever value it holds.
            X_Cd_Solicitacao_Nova = 0

            '********************************************************************************************
            'INICIAR TRANSAÇÃO
            '********************************************************************************************
            If Not Transacao_Iniciar(Me) Then : Exit Sub : End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Nova Solicitação."
            Application.DoEvents()

            With Rst_Cad
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The filter on code 0 loads the table's columns with no rows expected. A header
                ' is added only when the set is empty, and it is then used to obtain the new code.
                X_SQL = "SELECT * FROM DBO.TBL_COMPRAS_SOLICITACAO WHERE (CD_SOLICITACAO = 0)"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Cad, X_SQL)
                X_SQL = String.Empty

                If .RecordCount <= 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Nova Solicitação."
                    Application.DoEvents()

                    .AddNew()

                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                    .Fields("CD_FILIAL").Value = Codigo_Filial

                    ' The request moves goods from the source branch found above into the user's
                    ' current branch, which is both CD_FILIAL and CD_FILIAL_DESTINO.
                    .Fields("CD_FILIAL_ORIGEM").Value = X_Filial_Origem
                    .Fields("CD_FILIAL_DESTINO").Value = Codigo_Filial

                    .Fields("CD_STATUS").Value = 1 'ABERTO
                    .Fields("CD_ORIGEM_DADOS").Value = 18

                    .Fields("DS_SOLICITANTE").Value = frm_Principal.st_Usuario.Text

                    .Fields("CD_ORCAMENTO").Value = lbl_Cod.Text

                    ' The note suffix follows the flags: neither set gives the plain note;
                    ' X_Sem_Estoque alone gives "(Produtos Sem Estoque)"; both set give
                    ' "(Diferença de Estoque)". X_Diferenca_Estoque on its own changes nothing.
                    If X_Sem_Estoque Then
                        If Not X_Diferenca_Estoque Then
                            .Fields("DS_OBS").Value = "Solicitação Referente Orçamento Nr.: " & lbl_Cod.Text & " - (Produtos Sem Estoque)"
                        Else
                            .Fields("DS_OBS").Value = "Solicitação Referente Orçamento Nr.: " & lbl_Cod.Text & " - (Diferença de Estoque)"
                        End If
                    Else
                        .Fields("DS_OBS").Value = "Solicitação Referente Orçamento Nr.: " & lbl_Cod.Text
                    End If

                    .Fields("DT_ATUALIZACAO").Value = Dt_Agora

                    ' After Update, the client-side recordset holds the code assigned by the
                    ' database, and that value is read on the next lines.
                    .Update()

                    'BUSCA CÓDIGO GERADO
                    '---------------------------------------------------------------------------------------------------
                    X_Cd_Solicitacao_Nova = Rst_Cad.Fields("CD_SOLICITACAO").Value

                    Rst_Cad.Close()

                    Rst_Cad = Nothing
                End If
            End With

            Dim Ds_ItensSolicitados As New DataSet

            Dim Rst_Itens_Origem As New ADODB.Recordset

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens do Orçamento."
            Application.DoEvents()

            With Rst_Itens_Origem
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Grouping merges repeated lines of the same material, description and unit. Example:
            ' two lines of material 100 with quantities 3 and 2 become one row with quantity 5.
            X_SQL = "SELECT CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & lbl_Cod.Text & " GROUP BY CD_MATERIAL, DS_MATERIAL, DS_UNIDADE"
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Itens_Origem, X_SQL)
            X_SQL = String.Empty

            With Rst_Itens_Origem
                If .RecordCount > 0 Then
                    Dim X_Quantidade As String = ""
                    Dim Rst_Cad_Solicitacao_Itens As New ADODB.Recordset

                    With Rst_Cad_Solicitacao_Itens
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With

                    ' X_Cd_Item numbers the request lines from 1 and goes up for every grouped
                    ' row, including rows that are skipped. The numbers follow row position, so
                    ' skipped rows leave gaps.
                    Dim X_Cd_Item As Long = 1
                    Do While Not .EOF
                        If X_Sem_Estoque Then
                            Call Ds_ItensSolicitados.Clear()

                            ' Stock is read for the current branch only; the comparison uses
                            ' NR_ESTOQUE from the first row of the first table returned.
                            Ds_ItensSolicitados = Get_Estoque_Produto(Rst_Itens_Origem.Fields("CD_MATERIAL").Value, Codigo_Filial, "")
                            If Ds_ItensSolicitados.Tables.Count > 0 Then
                                ' A material that returns no table, or no stock row, is not
                                ' written to the request.
                                If Ds_ItensSolicitados.Tables(0).Rows.Count > 0 Then
                                    X_Quantidade = CDbl(Rst_Itens_Origem.Fields("NR_QUANTIDADE").Value)

                                    ' Example: ordered 10 with stock 4 writes 10, or 6 when
                                    ' X_Diferenca_Estoque is True; ordered 10 with stock 12 writes
                                    ' nothing.
                                    If CDbl(X_Quantidade) > CDbl(Ds_ItensSolicitados.Tables(0).Rows(0)("NR_ESTOQUE").ToString) Then
                                        frm_Principal.st_Status.Text = "Aguarde... Gravando Item Solicitação."
                                        Application.DoEvents()

                                        With Rst_Cad_Solicitacao_Itens
                                            ' The item recordset is closed and reopened on the
                                            ' empty filter before each insert, so every AddNew
                                            ' starts on a fresh empty set.
                                            If .State = ObjectStateEnum.adStateOpen Then : .Close() : End If

                                            X_SQL = "SELECT * FROM DBO.TBL_COMPRAS_SOLICITACAO_ITENS WHERE (CD_SOLICITACAO = 0)"
                                            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Cad_Solicitacao_Itens, X_SQL)
                                            X_SQL = String.Empty

                                            .AddNew()

                                            .Fields("CD_USUARIO").Value = Codigo_Usuario
                                            .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                            ' Each item is tied to the header through the code
                                            ' read after the header insert.
                                            .Fields("CD_SOLICITACAO").Value = X_Cd_Solicitacao_Nova

                                            .Fields("CD_ITEM").Value = X_Cd_Item
                                            .Fields("CD_MATERIAL").Value = Rst_Itens_Origem.Fields("CD_MATERIAL").Value
                                            .Fields("DS_MATERIAL").Value = Rst_Itens_Origem.Fields("DS_MATERIAL").Value
                                            .Fields("DS_UNIDADE").Value = Rst_Itens_Origem.Fields("DS_UNIDADE").Value
                                            If Not X_Diferenca_Estoque Then
                                                .Fields("NR_QUANTIDADE").Value = CDbl(X_Quantidade)
                                            Else
                                                .Fields("NR_QUANTIDADE").Value = CDbl(X_Quantidade) - CDbl(Ds_ItensSolicitados.Tables(0).Rows(0)("NR_ESTOQUE").ToString)
                                            End If

                                            .Fields("DT_ATUALIZACAO").Value = Dt_Agora

                                            .Update()
                                        End With
                                    End If
                                End If
                            End If
                        Else
                            ' Without X_Sem_Estoque, stock is never queried and every grouped row
                            ' is copied with its full summed quantity.
                            X_Quantidade = CDbl(Rst_Itens_Origem.Fields("NR_QUANTIDADE").Value)

                            frm_Principal.st_Status.Text = "Aguarde... Gravando Item Solicitação."
                            Application.DoEvents()

                            With Rst_Cad_Solicitacao_Itens
                                If .State = ObjectStateEnum.adStateOpen Then : .Close() : End If

                                X_SQL = "SELECT * FROM DBO.TBL_COMPRAS_SOLICITACAO_ITENS WHERE (CD_SOLICITACAO = 0)"
                                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Cad_Solicitacao_Itens, X_SQL)
                                X_SQL = String.Empty

                                .AddNew()

                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                .Fields("CD_SOLICITACAO").Value = X_Cd_Solicitacao_Nova

                                .Fields("CD_ITEM").Value = X_Cd_Item
                                .Fields("CD_MATERIAL").Value = Rst_Itens_Origem.Fields("CD_MATERIAL").Value
                                .Fields("DS_MATERIAL").Value = Rst_Itens_Origem.Fields("DS_MATERIAL").Value
                                .Fields("DS_UNIDADE").Value = Rst_Itens_Origem.Fields("DS_UNIDADE").Value
                                .Fields("NR_QUANTIDADE").Value = CDbl(X_Quantidade)

                                .Fields("DT_ATUALIZACAO").Value = Dt_Agora

                                .Update()
                            End With
                        End If

                        X_Cd_Item = X_Cd_Item + 1

                        .MoveNext()
                    Loop
                    ' The item recordset is closed once after the loop, because the loop leaves it
                    ' open after the last insert.
                    If Rst_Cad_Solicitacao_Itens.State = ObjectStateEnum.adStateOpen Then : Rst_Cad_Solicitacao_Itens.Close() : End If
                End If

                .Close()

                Rst_Itens_Origem = Nothing
            End With

            '********************************************************************************************
            'FINALIZAR TRANSAÇÃO
            '********************************************************************************************
            If Not Transacao_Finalizar(Me) Then : Exit Sub : End If

            ' The log entry is written after the commit, so it is recorded only for a request that
            ' was saved.
            Call Gravar_Log_Manual(lbl_Cod.Text, "TBL_ORCAMENTOS", "", "GEROU SOLICITACAO TRANSFERENCIA - FUNCAO: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Me)

            MsgBox("SOLICITAÇÃO DE TRANSFERÊNCIA GERADA COM SUCESSO!" & vbNewLine &
                   "Código da Solicitação: " & X_Cd_Solicitacao_Nova,
                   MsgBoxStyle.Information, My.Application.Info.Title)
        Catch ex As Exception
            ' The rollback has its own Try so that a failure while cancelling does not replace the
            ' original error reported below.
            Try
                '********************************************************************************************
                'CANCELAR TRANSAÇÃO
                '********************************************************************************************
                Call Transacao_Cancelar(Me)
            Catch
            End Try

            ' Errors are shown through Trata_Erros and end the method; a failed generation gives
            ' no success message and leaves no request in the database.
            Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

End Class
