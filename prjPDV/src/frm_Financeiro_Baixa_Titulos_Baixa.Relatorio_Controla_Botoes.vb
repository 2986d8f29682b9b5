' Handles the settlement form's receipt printing, permission loading and the enabled state of its
' fields and buttons. Behaviour depends on the first two characters of lab_Origem, and only the
' prefix "CR" does anything here. Get_Permissao_User fills the shared TbPermissoes recordset, and
' Controla_Botoes, Relatorio_Recibo and the edit and cancel paths read its X_INCLUIR, X_ALTERAR
' and X_EXCLUIR flags, so that recordset must be opened before any of them run.
' Carrega_Configuracoes_Usuario sets X_Autoriza_Desconto_Financeiro, which Controla_Botoes reads
' to decide whether the discount field is unlocked. Cancelar and Alterar route through
' Controla_Botoes or Localizar, and Excluir ends in Novo. Every method except Carrega_Imagens
' reports exceptions through Trata_Erros with its own method name.
Partial Public Class frm_Financeiro_Baixa_Titulos_Baixa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes sure there is a saved record before printing. When lbl_ID holds no number, Gravar(0)
    ''' is tried first, and the receipt is abandoned if lbl_ID is still not numeric after that
    ''' attempt.
    ''' </summary>
    Private Sub Relatorio_Recibo()
        Try

            If Not IsNumeric(lbl_ID.Text) Then
                Call Gravar(0)

                If Not IsNumeric(lbl_ID.Text) Then Exit Sub

            Else

                ' For an existing record, a disabled btn_Editar means the form is in edit mode,
                ' since Controla_Botoes(3) disables it. A user with alter rights is therefore
                ' offered a save first, and answering No prints without saving.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If

                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' Only the CR prefix builds a selection formula; for any other prefix,
            ' Ds_Formula_Relatorio keeps whatever it already held when Centra_Relatorio runs.
            ' Example: item 2, lançamento 150 and parcela 3 give "{SRE_FINANCEIRO_RECIBO.CD_ITEM}
            ' = 2 AND ...CD_LANCAMENTO_CR} = 150 AND ...NR_PARCELA} = 3". CLng raises on an empty
            ' or non-numeric box, which sends control to the Catch and skips the report.
            Select Case Mid(lab_Origem.Text, 1, 2)

                Case "CR"
                    Ds_Formula_Relatorio = "{SRE_FINANCEIRO_RECIBO.CD_ITEM} = " & CLng(ed_Item.Text) &
                                           " AND {SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = " & CLng(ed_Lancamento.Text) &
                                           " AND {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = " & CLng(ed_NrParcela.Text)

            End Select

            Call Centra_Relatorio("rel_Financeiro_Recibo_Normal.lay", "RECIBO.", "Emissão de Recibo", True, 0)

        Catch ex As Exception
            Trata_Erros(CStr(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name), Me.Name)
        End Try
    End Sub

    Private Sub Relatorio()
        Try

        Catch ex As Exception
            Trata_Erros(CStr(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name), Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Points the navigation bar at the main form's image list and picks each button icon from it
    ''' by index. btn_Recibo reuses index 4, the same image as btn_Imprimir. If an index is out of
    ''' range, the assignments after it are skipped, and only the error description is shown instead
    ''' of going through Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(2)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)

            btn_Custos.Image = frm_Principal.img_Menus.Images(69)
            btn_Recibo.Image = frm_Principal.img_Menus.Images(4)

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Loads this user's permission row for this form into the form-level TbPermissoes recordset,
    ''' matched on the form's Name and Codigo_Usuario. The other methods keep reading that recordset
    ''' for the rest of the form's life.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte

        Try

            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = CnBanco
                .CursorLocation = 3 ' adUseClient Usa o cursor no cliente.

                Dim Dv_Sql_Permissoes As String

                Dv_Sql_Permissoes = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS " &
                                    "WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, TbPermissoes, Dv_Sql_Permissoes)
                Dv_Sql_Permissoes = String.Empty

                ' Applies the same read-only rule that Controla_Botoes uses: the caption gets the
                ' suffix only when the insert, delete and alter flags are all False.
                If (TbPermissoes.Fields("X_INCLUIR").Value = False) _
                     And (TbPermissoes.Fields("X_EXCLUIR").Value = False) _
                     And (TbPermissoes.Fields("X_ALTERAR").Value = False) Then
                    Me.Text = Me.Text & " - SOMENTE LEITURA"
                End If

            End With

        Catch ex As Exception
            Trata_Erros(CStr(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name), Me.Name)
        End Try

    End Function

    ''' <summary>
    ''' Sets field and button state for a command: 1 prepares a new settlement, 3 enters edit and 4
    ''' returns to browsing. Any other value only runs the read-only check and resets the status
    ''' text. A user with no insert, delete or alter rights always ends in the locked state through
    ''' the jump to Fim, whatever the command.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)

        Try

            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            If (TbPermissoes.Fields("X_INCLUIR").Value = False) _
                     And (TbPermissoes.Fields("X_EXCLUIR").Value = False) _
                     And (TbPermissoes.Fields("X_ALTERAR").Value = False) Then

                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

                GoTo Fim
            End If

            Select Case Comando

                Case 1 'Novo Registro

                    ' Without insert rights a new entry still starts, but Habilita_Campo receives
                    ' 2 instead of 1, and save and delete stay off.
                    If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                        Call Habilita_Campo(1, Me)
                        btn_Salvar.Enabled = True
                        btn_Excluir.Enabled = True
                    Else
                        Call Habilita_Campo(2, Me)
                        btn_Salvar.Enabled = False
                        btn_Excluir.Enabled = False
                    End If

                    btn_Novo.Enabled = False
                    btn_Editar.Enabled = False
                    btn_Cancelar.Enabled = True

                    ' For CR, the discount box is unlocked only when the flag loaded by
                    ' Carrega_Configuracoes_Usuario is True, and its back colour follows the
                    ' enabled state.
                    Select Case Mid(lab_Origem.Text, 1, 2)

                        Case "CR"
                            If X_Autoriza_Desconto_Financeiro = True Then
                                txt_VlDesconto.Enabled = True
                                lab_VlDesconto.Enabled = True

                                txt_VlDesconto.BackColor = System.Drawing.SystemColors.Window
                            Else
                                txt_VlDesconto.Enabled = False
                                lab_VlDesconto.Enabled = False

                                txt_VlDesconto.BackColor = System.Drawing.SystemColors.ButtonFace
                            End If

                    End Select

                    If txt_Moeda.Enabled = True Then txt_Moeda.Focus()

                    Select Case Mid(lab_Origem.Text, 1, 2)

                        Case "CR"
                            ' Pre-fills the amount received with what is still open on the
                            ' instalment: the parcel value minus the sum of VL_PAGAMENTO over
                            ' earlier settlements, for example 500.00 - (200.00 + 100.00) =
                            ' 200.00. The grid row count serves as the test for earlier
                            ' settlements; when there are none, the field is left as it is.
                            If dgv_Detalhamento.RowCount > 0 Then
                                txt_VlRecebido.Text = CDbl(ed_VlParcela.Text) - CDbl(Ds_Pesquisa.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS").Compute("Sum(VL_PAGAMENTO)", ""))
                            End If

                            ' Reads the flag from the current row of the titles grid on
                            ' frm_Financeiro_Baixa_Titulos, so that grid must have a current row.
                            ' The warning label appears only when the entry does not move the
                            ' credit limit.
                            If frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("X_MOVIMENTA_LIMITE_CREDITO").Value = True Then
                                lbl_Movimenta_Limite_Credito.Visible = False
                            Else
                                lbl_Movimenta_Limite_Credito.Text = "LANÇAMENTO NÃO MOVIMENTA LIMITE DE CRÉDITO"
                                lbl_Movimenta_Limite_Credito.Visible = True
                            End If
                    End Select

                    txt_DtRecebimento.Text = Busca_DataHora_Servidor(1)

                    Call Carrega_Dados_Cabecalho()

                    'Buscar Contas CTB
                    Call Busca_Conta_Contabil()

                    ' Default currency, current account, history and accounting account come from
                    ' the first row of Ds_Configuracao_Financeira. Each code and description pair
                    ' is copied only when its code is numeric, so a blank or null code leaves that
                    ' field untouched. These defaults run after Busca_Conta_Contabil, so a numeric
                    ' CD_CONTA_CONTABIL_PADRAO overwrites whatever was in txt_Conta_CTB.
                    Select Case Mid(lab_Origem.Text, 1, 2)

                        Case "CR"
                            If Ds_Configuracao_Financeira.Tables.Count > 0 Then
                                If Ds_Configuracao_Financeira.Tables(0).Rows.Count > 0 Then

                                    'O conteudo da variavel é outro então está sendo feita a validação para que somente valores numericos sejam
                                    'aceitos nas variaveis.
                                    If IsNumeric(Ds_Configuracao_Financeira.Tables(0).Rows(0)("CD_MOEDA_PADRAO").ToString()) Then
                                        txt_Moeda.Text = Ds_Configuracao_Financeira.Tables(0).Rows(0)("CD_MOEDA_PADRAO").ToString()
                                        lbl_Moeda.Text = Ds_Configuracao_Financeira.Tables(0).Rows(0)("DS_MOEDA_PADRAO").ToString()
                                    End If

                                    If IsNumeric(Ds_Configuracao_Financeira.Tables(0).Rows(0)("CD_CONTA_CORRENTE_PADRAO").ToString()) Then
                                        txt_Conta_Corrente.Text = Ds_Configuracao_Financeira.Tables(0).Rows(0)("CD_CONTA_CORRENTE_PADRAO").ToString()
                                        lbl_Conta_Corrente.Text = Ds_Configuracao_Financeira.Tables(0).Rows(0)("DS_CONTA_CORRENTE_PADRAO").ToString()
                                    End If

                                    'Carrega o Historico Padrao qnd esta Habilitado Edição
                                    If IsNumeric(Ds_Configuracao_Financeira.Tables(0).Rows(0)("CD_HISTORICO_PADRAO").ToString()) Then
                                        txt_Historico.Text = Ds_Configuracao_Financeira.Tables(0).Rows(0)("CD_HISTORICO_PADRAO").ToString()
                                        lbl_Historico.Text = Ds_Configuracao_Financeira.Tables(0).Rows(0)("DS_HISTORICO_PADRAO").ToString()
                                    End If

                                    If IsNumeric(Ds_Configuracao_Financeira.Tables(0).Rows(0)("CD_CONTA_CONTABIL_PADRAO").ToString()) Then
                                        txt_Conta_CTB.Text = Ds_Configuracao_Financeira.Tables(0).Rows(0)("CD_CONTA_CONTABIL_PADRAO").ToString()
                                        lbl_Conta_CTB.Text = Ds_Configuracao_Financeira.Tables(0).Rows(0)("DS_CONTA_CONTABIL_PADRAO").ToString()
                                    End If

                                End If
                            End If

                    End Select

                    ' Formatting comes after the defaults so they are formatted too, and the
                    ' shared error provider is cleared so that no earlier validation marks remain
                    ' on the new entry.
                    Call Formata_Campos()
                    Call frm_Principal.ErrorProvider.Clear()

                ' Edit changes nothing when the user lacks alter rights, so the buttons keep their
                ' previous state; the delete button follows its own X_EXCLUIR flag.
                Case 3 'Editar Registro

                    'Botões
                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                        Call Habilita_Campo(1, Me)

                        btn_Salvar.Enabled = True

                        btn_Editar.Enabled = False
                        If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                            btn_Excluir.Enabled = True
                        Else
                            btn_Excluir.Enabled = False
                        End If
                        btn_Cancelar.Enabled = True

                        Select Case Mid(lab_Origem.Text, 1, 2)

                            Case "CR"
                                If X_Autoriza_Desconto_Financeiro = True Then
                                    txt_VlDesconto.Enabled = True
                                    lab_VlDesconto.Enabled = True

                                    txt_VlDesconto.BackColor = System.Drawing.SystemColors.Window
                                Else
                                    txt_VlDesconto.Enabled = False
                                    lab_VlDesconto.Enabled = False

                                    txt_VlDesconto.BackColor = System.Drawing.SystemColors.ButtonFace
                                End If
                        End Select

                    End If

                ' Cancel locks the fields and offers Novo and Editar according to the user's
                ' rights, with save, delete and cancel turned off.
                Case 4 'Cancelar

                    'Botões
                    Call Habilita_Campo(2, Me)

                    If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                        btn_Novo.Enabled = True
                    Else
                        btn_Novo.Enabled = False
                    End If

                    btn_Salvar.Enabled = False

                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                        btn_Editar.Enabled = True
                    Else
                        btn_Editar.Enabled = False
                    End If

                    btn_Excluir.Enabled = False
                    btn_Cancelar.Enabled = False
                    Call frm_Principal.ErrorProvider.Clear()

            End Select
Fim:

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(CStr(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name), Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the user's discount authorisation in X_Autoriza_Desconto_Financeiro. It must run
    ''' before Controla_Botoes(1) or Controla_Botoes(3) for the discount box to reflect the flag.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Usuario()
        'Esta Função tem por Objetivo Carregar as Configurações Adicionais do Usuario Como Desconto, Acrescimo, etc...
        Try
            Dim TbAux As New ADODB.Recordset
            Dim DvSql As String

            With TbAux
                .ActiveConnection = CnBanco
                .CursorLocation = 3 ' adUseClient Usa o cursor no cliente.

                DvSql = "SELECT X_AUTORIZA_DESCONTO_FINANCEIRO FROM DBO.TBL_USUARIOS WHERE CD_CODUSUARIO = " & Codigo_Usuario
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, TbAux, DvSql)
                DvSql = String.Empty

                X_Autoriza_Desconto_Financeiro = TbAux.Fields("X_AUTORIZA_DESCONTO_FINANCEIRO").Value

                .Close()

            End With

            TbAux = Nothing

        Catch ex As Exception
            Trata_Erros(CStr(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name), Me.Name)
        End Try
    End Sub

#Region "Rotina_Q_Selecionei"

#End Region

#Region "Novo_Registro"

#End Region

#Region "Excluir_Registro"
    ''' <summary>
    ''' Deletes the current settlement or discards an unsaved one. It stops without a message when
    ''' btn_Excluir is disabled or when Get_Situacao_Periodo_Contabil_Fiscal returns True for the
    ''' company, branch and receipt date.
    ''' </summary>
    Private Sub Excluir()
        Try

            'Modelo de Mensagem : Excluir Cadastro de " + OBJETO + " : " + NOME + "?"

            If btn_Excluir.Enabled = False Then Exit Sub

            'Implementação para Impedir Exclusão de Títulos de Períodos Fiscais Fechados 14/08/2019
            If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtRecebimento.Text) = True Then Exit Sub

            st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(lbl_ID.Text) Then

                ' vbDefaultButton2 makes No the default answer, so pressing Enter keeps the
                ' record.
                If MsgBox("Confirma Exclusão do Lançamento : " + lbl_ID.Text + "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                Select Case Mid(lab_Origem.Text, 1, 2)

                    Case "CR"
                        Dim Cd_Lancamento As Long = CLng(ed_Lancamento.Text)
                        Dim Cd_Item As Long = CLng(ed_Item.Text)
                        Dim Nr_Parcela As Long = CLng(ed_NrParcela.Text)

                        ' Linked rows are removed before the settlement row and then the receipt,
                        ' all keyed by the same lançamento, item and parcela. The linked rows are
                        ' the credit-limit movements, client advances with X_ADTO_CLIENTE = 1 and
                        ' TBL_CUSTOS_DESDOBRADOS rows with CD_ORIGEM = 11.
                        Call Deleta_Dados("TBL_ENTIDADES_LIMITE_CREDITO", "(CD_LANCAMENTO_CR = " & Cd_Lancamento & ") AND (CD_ITEM_BAIXA = " & Cd_Item & ") AND (NR_PARCELA_BAIXA = " & Nr_Parcela & ")")
                        Call Deleta_Dados("DBO.TBL_ENTIDADES_ADIANTAMENTOS", "(CD_LCTO_CR = " & Cd_Lancamento & ") AND (NR_PARCELA = " & Nr_Parcela & ") AND (CD_ITEM = " & Cd_Item & ") AND (X_ADTO_CLIENTE = 1)")
                        Call Deleta_Dados("DBO.TBL_CUSTOS_DESDOBRADOS", "(CD_LANCAMENTO = " & Cd_Lancamento & ") AND (NR_PARCELA = " & Nr_Parcela & ") AND (CD_ITEM_PARCELA = " & Cd_Item & ") AND (CD_ORIGEM = 11)")
                        Call Deleta_Dados("TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "(CD_LANCAMENTO = " & Cd_Lancamento & ") AND (CD_ITEM = " & Cd_Item & ") AND (NR_PARCELA = " & Nr_Parcela & ")")
                        Call Deleta_Dados("TBL_FINANCEIRO_RECIBO", "(CD_LANCAMENTO_CR = " & Cd_Lancamento & ") AND (CD_ITEM = " & Cd_Item & ") AND (NR_PARCELA = " & Nr_Parcela & ")")

                        ' Linha_Atual steps back by one because a settlement was removed, and this
                        ' happens before Atualiza_Numero_Baixa_CR and Carrega_Recebimentos run.
                        Linha_Atual -= 1
                        Call Atualiza_Numero_Baixa_CR()
                        Call Carrega_Recebimentos()

                End Select

                ' X_Gravou is set only after an actual deletion, not when an unsaved entry is
                ' discarded.
                X_Gravou = True
            Else

                If MsgBox("Cancelar Cadastro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            End If

            ' Both the deletion path and the discard path end by resetting the form with Novo(2).
            Call Novo(2)

            If txt_Moeda.Enabled = True Then txt_Moeda.Focus()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(CStr(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name), Me.Name)
        End Try
    End Sub
#End Region

#Region "Pesquisar_Registro"
#End Region

#Region "Localizar_Registro"
#End Region

#Region "Cancelar_Registro"
    ''' <summary>
    ''' A saved record is reloaded through Localizar, with Codigo_Pesquisado set from lbl_ID, which
    ''' discards any edits. An unsaved one is reset by Type_Cast and reopened as a new entry through
    ''' Controla_Botoes(1), which applies the CR defaults again.
    ''' </summary>
    Private Sub Cancelar()
        Try

            If IsNumeric(lbl_ID.Text) Then
                Codigo_Pesquisado = lbl_ID.Text
                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If
        Catch ex As Exception
            Trata_Erros(CStr(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name), Me.Name)
        End Try
    End Sub
#End Region

#Region "Alterar_Registro"
    ''' <summary>
    ''' Refuses to edit when Get_Situacao_Periodo_Contabil_Fiscal returns True for the company,
    ''' branch and receipt date, or when btn_Editar is disabled. Otherwise Controla_Botoes(3)
    ''' applies the edit permissions and focus moves to the currency field.
    ''' </summary>
    Private Sub Alterar()
        Try

            'Impedir Alteração de Títulos de Períodos Fiscais Fechados
            If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtRecebimento.Text) = True Then Exit Sub

            If btn_Editar.Enabled = False Then Exit Sub

            Call Controla_Botoes(3)
            If txt_Moeda.Enabled = True Then txt_Moeda.Focus()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(CStr(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name), Me.Name)
        End Try
    End Sub
#End Region

End Class
