' Drives the client/supplier entry screen's button and field states, prints its reports, loads
' company settings, and handles edit, cancel and delete. Controla_Botoes is the central state
' switch: mode 1 prepares a blank record, mode 3 opens the loaded record for editing, and mode 4
' locks the screen after a record is shown and logs changes. Alterar, and Cancelar for an unsaved
' record, call it, while Excluir finishes through Novo(2). The three report methods share one
' pattern: make sure the record has a numeric code, optionally save, set the selection formula in
' Variaveis, then open a layout. Every method passes failures to Trata_Erros together with its own
' name.
Imports ADODB
Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Comando selects the screen mode, and only 1, 3 and 4 are handled. Any other value changes
    ''' nothing but the status text. Comando is also ignored entirely when the user lacks all three
    ''' edit permissions.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status bar repaint before the control updates run.
            Application.DoEvents()

            ' With no include, delete or alter permission, the screen gets the same Habilita_Campo
            ' mode 2 that Case 4 uses, and every editing button is disabled.
            If TbPermissoes!X_INCLUIR = False And TbPermissoes!X_EXCLUIR = False And TbPermissoes!X_ALTERAR = False Then
                Call Procedures.Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    Case 1
                        ' Without include permission, the fields get mode 2 and Save/Delete stay
                        ' off. Cancel is still enabled below, and the blank-record reset still
                        ' runs.
                        If TbPermissoes!X_INCLUIR = True Then  'Incluir
                            Call Procedures.Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Call Procedures.Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                            btn_SRF.Enabled = False
                        End If

                        Configura_Campos(Me)
                        ' Both snapshots are reset to one-element arrays, so Length is 1. The
                        ' Length > 1 test in Case 4 then skips the change log on the first display
                        ' after a new record.
                        Vetor_Dados_Atual = New String(0) {}
                        Vetor_Dados_Anterior = New String(0) {}
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        lkb_Consulta_Site_Simples_Nacional.Visible = False
                        cmb_Exibir_Historico_Movimentacao.SelectedIndex = 1
                        cmb_Enviar_Danfe_PDF.SelectedIndex = 1
                        cmb_Enviar_Boleto_PDF.SelectedIndex = 1
                        cmb_Permite_Gerar_Remessa_Boleto.SelectedIndex = 1
                        cmb_Ativo.SelectedIndex = 1
                        X_Localizou = False
                        Ds_UF = ""
                        txt_NrMelhor_Dia.Text = 0
                        X_ESTRANGEIRA = False
                        frm_Principal.ErrorProvider.Clear()

                        '-----[Treagamento do Simples(Produtor Rural)]---------------------------'
                        txt_IEProdutor_Rural.Enabled = False
                        lab_IEProdutor_Rural.Enabled = False
                        txt_IEProdutor_Rural.BackColor = System.Drawing.SystemColors.ButtonFace
                        '------------------------------------------------------------------------'

                        Variaveis.txt_DescCampo = ""

                        Formata_Campos()
                        ' This check runs after Habilita_Campo and Formata_Campos, so a user
                        ' without this authorization keeps the activation combo locked even though
                        ' fields were enabled.
                        If Variaveis.X_Autoriza_Ativar_Inativar_Entidade = False Then cmb_Ativo.Enabled = False

                    Case 3
                        ' Without alter permission, Case 3 does nothing and the screen keeps its
                        ' previous state.
                        If TbPermissoes!X_ALTERAR = True Then  'Alterar
                            Call Procedures.Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            Configura_Campos(Me)

                            ' The delete button follows its own permission, independent of the
                            ' alter permission.
                            If TbPermissoes!X_EXCLUIR = True Then btn_Excluir.Enabled = True Else btn_Excluir.Enabled = False 'Excluir

                            btn_Cancelar.Enabled = True

                            ' Strips dots, slash and hyphen from the document number. For example,
                            ' "123.456.789-09" leaves 11 digits, an individual's CPF, which
                            ' enables the person and spouse groups. A 14-digit company number
                            ' disables them.
                            If Len(Replace(Replace(Replace(txt_NrCNPJ.Text, ".", ""), "/", ""), "-", "")) = 11 Then
                                gb_PessoaFisica.Enabled = True
                                gb_Conjuge.Enabled = True
                            Else
                                gb_PessoaFisica.Enabled = False
                                gb_Conjuge.Enabled = False
                            End If

                            '-----[Treagamento do Simples(Produtor Rural)]---------------------------'
                            If cmb_Produtor.SelectedIndex = 0 Then
                                txt_IEProdutor_Rural.Enabled = False
                                lab_IEProdutor_Rural.Enabled = False
                                txt_IEProdutor_Rural.BackColor = System.Drawing.SystemColors.ButtonFace
                            Else
                                txt_IEProdutor_Rural.Enabled = True
                                lab_IEProdutor_Rural.Enabled = True
                                txt_IEProdutor_Rural.BackColor = System.Drawing.SystemColors.Window
                            End If
                            '------------------------------------------------------------------------'
                            If Variaveis.X_Autoriza_Ativar_Inativar_Entidade = False Then cmb_Ativo.Enabled = False
                        End If

                    Case 4
                        Call Procedures.Habilita_Campo(2, Me)
                        Formata_Campos()
                        X_Localizou = False

                        ' New and Edit buttons follow the include and alter permissions, while
                        ' Save, Delete and Cancel are always off in this mode.
                        If TbPermissoes!X_INCLUIR = True Then btn_Novo.Enabled = True Else btn_Novo.Enabled = False
                        btn_Salvar.Enabled = False
                        If TbPermissoes!X_ALTERAR = True Then btn_Editar.Enabled = True Else btn_Editar.Enabled = False
                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False
                        frm_Principal.ErrorProvider.Clear()

                        '-----[Controle das alterações do CLiente/Fornecedor]-----'
                        Vetor_Dados_Atual = Procedures.Carrega_Vetor_Dados_Tela(Me)
                        ' A previous snapshot longer than one element came from an earlier
                        ' Carrega_Vetor_Dados_Tela call rather than the Case 1 reset. Only then
                        ' are both snapshots passed to Grava_Vetor_Dados_Tela for TBL_ENTIDADES
                        ' under the shown code.
                        If Vetor_Dados_Anterior.Length > 1 Then Procedures.Grava_Vetor_Dados_Tela(Me, "TBL_ENTIDADES", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        ' The current snapshot becomes the baseline, so the next Case 4 call
                        ' compares against the data shown now.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                        '---------------------------------------------------------'

                        If Variaveis.X_Autoriza_Ativar_Inativar_Entidade = False Then cmb_Ativo.Enabled = False
                End Select
            End If

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The method name is obtained through reflection, so the message identifies where the
            ' error happened.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Relatorio()
        Try
            ' An unsaved record, with a non-numeric code, is saved first with Gravar(0). If the
            ' code is still not numeric afterwards, no record exists to print, and the report is
            ' abandoned.
            If IsNumeric(lbl_Cod.Text) = False Then
                Call Gravar(0)
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            Else
                If TbPermissoes!X_ALTERAR = True Then
                    ' Case 3 disables the Edit button, so a disabled Edit means the record is open
                    ' for editing. The user is asked whether to save first; answering No prints
                    ' the stored data.
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Gravar(0)
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."

            Application.DoEvents()
            ' The print settings form is shown before the selection formula and layout are set.
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' The formula limits the report to the current record, e.g. code 57 gives
            ' "{SEL_CLIENTES.CD_ENTIDADE} = 57".
            Variaveis.Ds_Formula_Relatorio = "{SEL_CLIENTES.CD_ENTIDADE} = " & lbl_Cod.Text
            Call Centra_Relatorio("rel_Clientes.lay", "RELAÇÃO DE CLIENTES CADASTRADOS.", "Relatório de Clientes Cadastrados", False, 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the automatic customer advance account flag and account code of company Codigo_Empresa
    ''' into the form-level X_Gera_Conta_Adto and Cod_Conta_CTB_Adto.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Empresa()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Empresa."
            Application.DoEvents()

            Dim TbEmpresa As New ADODB.Recordset
            Dim Ds_SQL As String
            With TbEmpresa
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                Ds_SQL = "SELECT X_GERAR_CONTA_ADIANTAMENTO_CLIENTE_AUTOMATICO, CD_CONTA_CTB_ADIANTAMENTO_CLIENTE_AUTOMATICO FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa
                ' Abrir_RecordSet receives the method and form names, which it can use for error
                ' reporting.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbEmpresa, Ds_SQL)
                Ds_SQL = String.Empty
                ' The fields are read from the current row right after opening, i.e. the first row
                ' returned.
                X_Gera_Conta_Adto = !X_GERAR_CONTA_ADIANTAMENTO_CLIENTE_AUTOMATICO
                ' A null or non-numeric account code is stored as an empty string, so
                ' Cod_Conta_CTB_Adto is either a number or empty.
                If IsNumeric(!CD_CONTA_CTB_ADIANTAMENTO_CLIENTE_AUTOMATICO) Then
                    Cod_Conta_CTB_Adto = !CD_CONTA_CTB_ADIANTAMENTO_CLIENTE_AUTOMATICO
                Else
                    Cod_Conta_CTB_Adto = ""
                End If
                ' The recordset is closed and released inside the With block after both values
                ' have been copied out.
                .Close()
                TbEmpresa = Nothing
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same save-before-print steps as Relatorio, but filters on the SEL_ENTIDADES view
    ''' and prints the individual's registration sheet.
    ''' </summary>
    Private Sub Relatorio_PF()
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Call Gravar(0)
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            Else
                If TbPermissoes!X_ALTERAR = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Gravar(0)
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            Variaveis.Ds_Formula_Relatorio = "{SEL_ENTIDADES.CD_ENTIDADE} = " & lbl_Cod.Text


            Call Centra_Relatorio("rel_Ficha_Cadastral_PF.lay", "FICHA CADASTRAL.", "Ficha Cadastral", False, 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Identical to Relatorio_PF except for the layout, which is the company registration sheet.
    ''' </summary>
    Private Sub Relatorio_PJ()
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Call Gravar(0)
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            Else
                If TbPermissoes!X_ALTERAR = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Gravar(0)
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            Variaveis.Ds_Formula_Relatorio = "{SEL_ENTIDADES.CD_ENTIDADE} = " & lbl_Cod.Text
            Call Centra_Relatorio("rel_Ficha_Cadastral_PJ.lay", "FICHA CADASTRAL.", "Ficha Cadastral", False, 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Alterar()
        Try
            ' This guard ties the action to the Edit button state, so any caller is refused when
            ' editing is not currently allowed.
            If btn_Editar.Enabled = False Then Exit Sub

            Call Controla_Botoes(3)

            ' Focus goes to the code field only if Controla_Botoes left it enabled.
            If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Cancelar()
        Try
            ' A saved record is discarded by reloading it through Localizar with its own code. An
            ' unsaved one is cleared with Type_Cast and a fresh mode-1 blank screen.
            If IsNumeric(lbl_Cod.Text) Then
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Excluir()
        Try
            ' This guard refuses the action whenever the Delete button is disabled, matching the
            ' permission and mode rules of Controla_Botoes.
            If btn_Excluir.Enabled = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            ' An unsaved record is only abandoned after confirmation, with no database delete.
            ' DefaultButton2 makes No the default answer.
            If Not IsNumeric(lbl_Cod.Text) Then
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            Else
                If MsgBox("Confirma Exclusão do Cliente : " & txt_Entidade.Text & "?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
                ' The loading indicator starts before the deletes.
                Call Procedures.Loading_Inicia()
                'Deleta as Imagens
                Call Deleta_Dados("TBL_BIBLIOTECA_DOCUMENTOS", "(DS_FORM = '" & Me.Name & "' AND CD_REFERENCIA = " & lbl_Cod.Text & ")")
                ' Documents linked by this form's name and record code are removed first, then the
                ' entity row itself.
                Call Deleta_Dados("TBL_ENTIDADES", "(CD_ENTIDADE = " & lbl_Cod.Text & ")")
            End If

            ' Both paths end with Novo(2), resetting the screen after a delete or an abandoned new
            ' record.
            Call Novo(2)
            If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
            frm_Principal.st_Status.Text = "Pronto."
            frm_Principal.ErrorProvider.Clear()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
