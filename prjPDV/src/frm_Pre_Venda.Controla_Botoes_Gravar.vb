' Manages the pre-sale form's record life cycle: it switches the editing state and buttons,
' validates and saves the header row of TBL_PDV_PRE_VENDA, and handles cancelling, deleting and
' printing. Controla_Botoes is the hub of this cycle: Alterar calls it with 3 to start editing,
' Cancelar calls it with 1 to restart an unsaved entry, and mode 4 snapshots the screen and
' records the differences from the previous snapshot. Gravar runs two rounds of error-provider
' validation and the credit checks before it writes through the shared recordset TbNFEntrada. It
' then passes the resulting code to Localizar through Variaveis.Codigo_Pesquisado. Relatorio and
' Cancelar both depend on the code held in lbl_Cod, and each routine reports its exceptions
' through Trata_Erros.
Imports System.ComponentModel
Imports Mivorio.Comercial_e_Servicos
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresaria.DBO
Imports Mivorio.Empresarial.Utilitarios
Imports System.Reflection

Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

    ' Construção do Lançamento do Workflow Financeiro

    Private Sub Controla_Botoes(ByVal Comando As Byte)
        ' 1 - Novo
        ' 2 - Salvar
        ' 3 - Editar
        ' 4 - Cancelar
        ' 5 - Excluir

        Try

            ' Shows a waiting message, and DoEvents lets the status bar repaint before the button
            ' logic runs.
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            ' When the user has none of the include, delete or alter permissions, the form is
            ' forced read-only and Comando is ignored entirely; btn_Cancelar is left as it was.
            If (TbPermissoes.Fields("X_INCLUIR").Value = False) And (TbPermissoes.Fields("X_EXCLUIR").Value = False) And _
            (TbPermissoes.Fields("X_ALTERAR").Value = False) Then

                Call Habilita_Campo(2, Me)

                Me.btn_Novo.Enabled = False
                Me.btn_Salvar.Enabled = False
                Me.btn_Editar.Enabled = False
                Me.btn_Excluir.Enabled = False

            Else

                ' Only modes 1, 3 and 4 are handled here; any other value leaves the buttons
                ' unchanged and only resets the status text.
                Select Case Comando
                    Case 1

                        ' A new entry is editable only with include permission; otherwise the
                        ' fields are opened in the same mode 2 used for read-only display, and
                        ' saving stays off.
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            Me.btn_Salvar.Enabled = True
                            Me.btn_Excluir.Enabled = False
                        Else
                            Call Habilita_Campo(2, Me)
                            Me.btn_Salvar.Enabled = False
                            Me.btn_Excluir.Enabled = False
                        End If

                        ' The lock call here uses mode 0 and ignores its result, unlike the edit
                        ' path. Resetting both snapshot arrays to one element makes the next mode
                        ' 4 call skip the change log, because its check needs Length > 1.
                        Set_Registro_Bloqueado(True, 0, TbNFEntrada, Me)
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        Me.btn_Novo.Enabled = False
                        Me.btn_Editar.Enabled = False
                        Me.btn_Cancelar.Enabled = True
                        ' Clears the per-item discount and surcharge strings and zeroes the totals
                        ' so that nothing from the previously shown record carries into the new
                        ' one.
                        Vl_Desconto_Itens = ""
                        Vl_Acrescimo_Itens = ""
                        Me.ed_VlTotalNF.Text = 0
                        Me.ed_NrItens.Text = 0
                        Me.ed_VlTotal_Descontos.Text = 0
                        Me.ed_VlDesconto_Itens.Text = 0
                        Me.txt_DtEmissao.Text = CStr(Busca_DataHora_Servidor(1))

                        ' Each default value is validated by calling its Validating handler
                        ' directly with a fresh CancelEventArgs; any Cancel the handler sets is
                        ' never read.
                        Dim c As New CancelEventArgs
                        Dim e As New CancelEventArgs
                        Dim F As New CancelEventArgs

                        ' A default is applied only when its code is numeric, so an empty or
                        ' non-numeric default leaves the field blank for the user to fill in.
                        If IsNumeric(Cd_Cliente_Padrao) Then
                            txt_Cliente.Text = Cd_Cliente_Padrao
                            txt_Cliente_Validating(Me, c)
                        End If
                        If IsNumeric(Cd_Carteira_Padrao) Then
                            txt_Carteira.Text = Cd_Carteira_Padrao
                            txt_Carteira_Validating(Me, e)
                        End If
                        If IsNumeric(Cd_FrPagamento_Padrao) Then
                            txt_FrPagto.Text = Cd_FrPagamento_Padrao
                            lbl_FrPagto.Text = Ds_FrPagamento_Padrao
                            txt_FrPagto_Validating(Me, F)

                            ' The discount mode is turned on when at least one discount row exists
                            ' for the default payment method; with no numeric default,
                            ' X_Usa_Desconto_Valor keeps its previous value.
                            If Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " + txt_FrPagto.Text) > 0 Then
                                X_Usa_Desconto_Valor = True
                            Else
                                X_Usa_Desconto_Valor = False
                            End If

                        End If

                        frm_Principal.st_Status.Text = "Validando Status."
                        Application.DoEvents()

                        ' A new pre-sale starts with status 1, which is validated like the other
                        ' defaults.
                        Dim CancelE As New CancelEventArgs
                        ed_Status.Text = 1
                        ed_Status_Validating(Me, CancelE)

                        ' ******************************************
                        ' Botão Novo Implementado e Guidata Gerada.
                        ' ******************************************

                        ' Reset Variables
                        Variaveis.txt_DescCampo = ""
                        ' Fields are formatted and leftover validation errors cleared last, after
                        ' all the defaults have been written.
                        Call Formata_Campos()
                        frm_Principal.ErrorProvider.Clear()

                    Case 3

                        ' Without alter permission, mode 3 changes nothing.
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                            ' A True result from the mode 1 lock aborts editing before any field
                            ' or button is enabled.
                            If Set_Registro_Bloqueado(True, 1, TbNFEntrada, Me) Then
                                Exit Sub
                            End If

                            Call Habilita_Campo(1, Me)
                            Me.btn_Salvar.Enabled = True
                            Me.btn_Editar.Enabled = False
                            Me.btn_Cancelar.Enabled = True
                            ' AndAlso guards the query: when the payment code is blank or not
                            ' numeric, the SQL filter is never built and discount mode is switched
                            ' off.
                            If IsNumeric(txt_FrPagto.Text) AndAlso Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " + txt_FrPagto.Text) > 0 Then
                                X_Usa_Desconto_Valor = True
                            Else
                                X_Usa_Desconto_Valor = False
                            End If
                        End If

                    Case 4           ' Voltar a Posição Anterior independente se está Cancelando ou Salvando um Registro


                        ' ******************************************
                        ' Botão Salvar Implementado e Guidata Gerada.
                        ' ******************************************

                        Call Habilita_Campo(2, Me)
                        ' Mode 2 of the lock call is used on both save and cancel, because both
                        ' routes go through this branch.
                        Set_Registro_Bloqueado(True, 2, TbNFEntrada, Me)

                        ' After a save or cancel, Novo and Editar follow the include and alter
                        ' permissions, and Salvar, Excluir and Cancelar are always disabled.
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Me.btn_Novo.Enabled = True
                        Else
                            Me.btn_Novo.Enabled = False
                        End If
                        Me.btn_Salvar.Enabled = False
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Me.btn_Editar.Enabled = True
                        Else
                            Me.btn_Editar.Enabled = False
                        End If
                        Me.btn_Excluir.Enabled = False
                        Me.btn_Cancelar.Enabled = False


                        frm_Principal.ErrorProvider.Clear()

                        ' Captures the current screen values so they can be compared with the
                        ' previous snapshot.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        ' Changes are logged only when a real previous snapshot exists. After Novo
                        ' the array has one element (Length 1), so the first save of a new record
                        ' logs nothing.
                        If Vetor_Dados_Anterior.Length > 1 Then
                            ' Records the differences for the row identified by lbl_Cod, using
                            ' TBL_PDV_PRE_VENDA as the table name.
                            Grava_Vetor_Dados_Tela(Me, "TBL_PDV_PRE_VENDA", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        ' Variável Global para Guidata
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select

            End If

            ' return the text back to status
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The error text is the exception message plus the name of the failing routine,
            ' obtained through reflection; the same pattern is used in every handler in this
            ' class.
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Prints the current pre-sale, saving it first when needed, so that the report filter always
    ''' has a numeric code in lbl_Cod.
    ''' </summary>
    Private Sub Relatorio()

        Try
            If Not IsNumeric(lbl_Cod.Text) Then

                ' An unsaved record is saved first. Gravar can exit early (button disabled,
                ' validation error or credit refused), so lbl_Cod is checked again afterwards.
                Call Gravar(0)

                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If

            Else
                ' Testa Update do Regisrtro
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    ' A disabled Editar button together with alter permission means the record is
                    ' in edit mode, so the user is offered a save of any pending changes.
                    ' Declining still prints the stored data.
                    If Me.btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()
            ' Stores this form's name in frm_Chamou before the print configuration form is opened.
            Variaveis.frm_Chamou = Me.Name


            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' Restricts the report to this one pre-sale; for example, lbl_Cod "57" gives
            ' {SEL_PDV_PRE_VENDA.CD_PRE_VENDA} = 57.
            Variaveis.Ds_Formula_Relatorio = "{SEL_PDV_PRE_VENDA.CD_PRE_VENDA} = " & lbl_Cod.Text

            Call Centra_Relatorio("rel_Pre_Venda.lay", "DADOS DA PRÉ-VENDA.", "Relatório de Pré-Venda", False, 0)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Puts a loaded pre-sale into edit mode, after checks on the button state, the status and the
    ''' allowed editing window.
    ''' </summary>
    Private Sub Alterar()

        Try
            ' Exit Subrotina
            If btn_Editar.Enabled = False Then
                ' Editar is disabled while the form is already editing or lacks permission, so
                ' this also blocks repeated calls.
                Exit Sub
            End If

            ' Status 2 blocks any change, as the message states.
            If ed_Status.Text = 2 Then
                MsgBox("Atenção... Pré-Venda Nr. " + lbl_Cod.Text + " FINALIZADA OU FATURADA." + vbCr + _
                        "IMPOSSÍVEL FAZER ALTERAÇÕES. Pois ela gerou Cupom Fiscal.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If

            ' Verifica Data de Emissão
            If Not Verifica_Dias_Alterar_Dados(Me, Me.lbl_DtCadastro.Text) Then
                ' Editing is refused when the cadastro date falls outside the window that
                ' Verifica_Dias_Alterar_Dados allows.
                Exit Sub
            End If

            ' Bloqueia registro
            Call Controla_Botoes(3)
            ' Focus moves to the code box only when it is enabled, because focusing a disabled
            ' control does nothing useful.
            If txt_Codigo.Enabled = True Then txt_Codigo.Focus()

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Cancels in one of two ways: a saved pre-sale is marked with status 4 in the database and
    ''' reloaded, and an unsaved one is reset to a fresh entry.
    ''' </summary>
    Private Sub Cancelar()

        Try

            If IsNumeric(lbl_Cod.Text) Then

                ' Seta Variável Somente Durante Cancelamento
                Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                ' Writes status 4 straight to the database, outside the recordset, and then
                ' Localizar reloads the row using the code set just above.
                ConexaoBd.CnBanco.Execute(String.Format("UPDATE TBL_PDV_PRE_VENDA SET CD_STATUS = 4 WHERE CD_PRE_VENDA = {0}", lbl_Cod.Text))
                Call Localizar()
            Else
                ' With no saved code, the fields are processed by Type_Cast and mode 1 restarts a
                ' blank entry with the defaults.
                Call Procedures.Type_Cast(Me)

                Call Controla_Botoes(1)
            End If


        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes a saved pre-sale after confirmation, or discards an unsaved one, and then resets the
    ''' form through Novo(2).
    ''' </summary>
    Private Sub Excluir()

        Try
            ' Exit Subrotina
            If btn_Excluir.Enabled = False Then
                Exit Sub
            End If

            ' Status 2 blocks deletion, just as it blocks editing in Alterar.
            If ed_Status.Text = 2 Then
                MsgBox("Pré-Venda Faturada! Impossível Eccluir.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()


            If IsNumeric(lbl_Cod.Text) Then

                ' DefaultButton2 makes No the default, so pressing Enter does not delete.
                If MsgBox("Confirma Exclusão do Lançamento da Pré-Venda : " + lbl_Cod.Text + "?", _
                 MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If
                Loading_Inicia()
                ' Item rows are removed before the header row, so no items are left referring to a
                ' pre-sale that no longer exists.
                Deleta_RegTabela("DBO.TBL_PDV_PRE_VENDA_ITENS", "CD_PRE_VENDA", lbl_Cod.Text)
                Deleta_Dados("TBL_PDV_PRE_VENDA", "(CD_PRE_VENDA = " & lbl_Cod.Text & ")")


            Else
                ' When there is no saved code, nothing is deleted; the user only confirms throwing
                ' away the entry in progress.
                If MsgBox("Cancelar Cadastro?", _
               MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

            End If

            ' Both branches end here, so the form is reset after a deletion and after discarding
            ' an unsaved entry.
            Call Novo(2)

            If Me.txt_Codigo.Enabled = True Then Me.txt_Codigo.Focus()


            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Validates the screen and writes the pre-sale header, inserting when lbl_Cod has no numeric
    ''' code and updating otherwise; Comando is not read.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Try
            ' Exit Subrotina
            If btn_Salvar.Enabled = False Then
                Exit Sub
            End If

            ' Tabbing away from the focused control lets its pending input be validated before the
            ' checks below run.
            SendKeys.Send("{TAB}")
            Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            'Teste Campos Obrigatórios
            If Not IsNumeric(txt_Cliente.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Fornecedor é Obrigatório.")
            End If
            If Not IsNumeric(txt_Vendedor.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
            End If
            If Not IsNumeric(txt_Carteira.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If
            If Not IsNumeric(txt_FrPagto.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            End If
            If Not IsNumeric(ed_Status.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Código do Status é Obrigatório.")
            End If


            If Not IsDate(txt_DtEmissao.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "Data de Emissão é Obrigatório.")
            End If

            ' Verifica Error Provider

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            If IsDate(txt_DtEmissao.Text) Then
                ' Verifica Data de Emissão
                If Not Verifica_Dias_Alterar_Dados(Me, txt_DtEmissao.Text) Then
                    Exit Sub
                End If
            End If

            ' The discount check runs only when there are products; for example, products 100 and
            ' discount 120 flag an error, while products 0 skip it. CDbl throws on non-numeric
            ' text, which the Catch below handles.
            If CDbl(ed_VlProdutos.Text) > 0 Then
                If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlProdutos.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "Valor do Desconto não pode ser Maior que o Valor Total.")
                End If
            End If

            ' Inside this branch the client code is numeric, so the required-field error above
            ' cannot be pending on txt_Cliente. A False result is treated as blocked, and a
            ' non-blocked client gets an empty message.
            If IsNumeric(txt_Cliente.Text) And IsNumeric(txt_FrPagto.Text) Then
                If Get_Cliente_Bloqueado(Me, txt_FrPagto.Text, txt_Cliente.Text) = False Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Pré-Venda Bloqueada para esse Cliente nas Vendas a Prazo.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
                End If
            End If

            ' The second round catches the errors added by the discount and blocked-client checks.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If


            If IsNumeric(txt_Cliente.Text) Then
                ' The pending-receivables check runs only when X_Exibir_Pendecia_Financeira is
                ' set, and it looks at this client's titles with a balance above zero.
                If X_Exibir_Pendecia_Financeira Then
                    If Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True) Then
                        ' Declining the prompt, or leaving X_Autorizou_Credito anything other than
                        ' True after the authorization form, ends the save with nothing written.
                        If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", _
                                  MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                            Variaveis.frm_Chamou = Me.Name
                            Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            If X_Autorizou_Credito <> True Then
                                Exit Sub
                            End If
                        Else
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' The credit limit check runs for every save, with or without a client code, and
            ' compares ed_VlTotalNF against the limit for this table.
            If Verifica_Limite_Credito(True, txt_FrPagto.Text, txt_Cliente.Text, ed_VlTotalNF.Text, "TBL_PDV_PRE_VENDA") = False Then
                If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", _
                    MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                    Variaveis.frm_Chamou = Me.Name
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                    If X_Autorizou_Credito <> True Then
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If

            ' Testa se Existe Entidade
            If IsNumeric(lbl_Cod.Text) Then
                ' Only an existing record is checked against its stored client entity.
                Verifica_Entidade_Lancamento(TbNFEntrada, "CD_CLIENTE", txt_Cliente, Me)
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Loading_Inicia()


            Dim Qr_Sql As String = ""

            With TbNFEntrada
                ' A closed recordset is opened on a filter for code 0 with pessimistic locking, as
                ' the target for AddNew.
                If .State = ADODB.ObjectStateEnum.adStateClosed Then
                    Qr_Sql = "SELECT * FROM DBO.TBL_PDV_PRE_VENDA WHERE (CD_PRE_VENDA = 0)"
                    .Open(Qr_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Qr_Sql = String.Empty

                ElseIf IsNumeric(lbl_Cod.Text) = False Then
                    .Close()
                    Qr_Sql = "SELECT * FROM DBO.TBL_PDV_PRE_VENDA WHERE (CD_PRE_VENDA = 0)"
                    .Open(Qr_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Qr_Sql = String.Empty

                End If

                ' CD_USUARIO is set only when inserting, so it keeps the creator, while
                ' CD_USUARIOAT is overwritten on every save.
                If IsNumeric(lbl_Cod.Text) = False Then
                    .AddNew()

                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If

                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_FILIAL").Value = Codigo_Filial
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                .Fields("CD_CLIENTE").Value = txt_Cliente.Text
                .Fields("DT_EMISSAO").Value = txt_DtEmissao.Text
                .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
                .Fields("CD_STATUS").Value = ed_Status.Text
                .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                .Fields("VL_ACRESCIMO").Value = CDbl(txt_VlAcrescimo.Text)
                .Fields("DS_OBSERVACOES").Value = txt_OBS.Text
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                ' A blank or non-numeric price table is stored as NULL rather than written as
                ' text.
                If IsNumeric(txt_Tabela_Preco.Text) Then
                    .Fields("CD_TABELA_PRECO").Value = txt_Tabela_Preco.Text
                Else
                    .Fields("CD_TABELA_PRECO").Value = DBNull.Value
                End If

                ' The Update commits both the inserted and the edited row; the key is read back
                ' from the recordset afterwards.
                .Update()
            End With

            ' Computes the MD5 for the saved row, selected by its CD_PRE_VENDA.
            Call GravarMD5(String.Format("CD_PRE_VENDA = {0}", TbNFEntrada.Fields("CD_PRE_VENDA").Value), "TBL_PDV_PRE_VENDA", "")

            'Rodapé
            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."


            ' A new record gets its generated code copied into lbl_Cod and txt_Codigo, which makes
            ' later saves updates.
            If IsNumeric(lbl_Cod.Text) = False Then
                lbl_Cod.Text = CStr(TbNFEntrada.Fields("CD_PRE_VENDA").Value)
                txt_Codigo.Text = lbl_Cod.Text
            End If

            ' Seta Variável Somente Durante Gravação
            Variaveis.Codigo_Pesquisado = lbl_Cod.Text
            ' Reloads the saved pre-sale by the code in Codigo_Pesquisado, so the screen shows
            ' what was stored.
            Call Localizar()

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Any pending AddNew or edit is discarded so that a failed save does not leave a
            ' half-filled row on the shared recordset for the next call.
            If TbNFEntrada.State = ADODB.ObjectStateEnum.adStateOpen AndAlso TbNFEntrada.EditMode <> ADODB.EditModeEnum.adEditNone Then
                TbNFEntrada.CancelUpdate()
            End If
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
