' Shows, edits, deletes and generates the installments of the note open in frm_Outras_Notas,
' stored in TBL_NOTAS_EMITIDAS_PARCELAS and keyed by CD_NOTA plus NR_PARCELA. Header values, the
' note status, its total and the payment form are read from frm_Outras_Notas each time they are
' needed, and Carrega_Dados_Cabecalho copies them into this form's ed_ fields. Toolbar buttons
' send their shortcut keys through SendKeys, and the form's KeyDown handler maps each key to Novo,
' Gravar, Alterar, Excluir, Cancelar, Relatorio or closing. The shared Codigo_Pesquisado value
' carries the installment number to Localizar, which loads one row and calls
' Carrega_Totais_Parcelas to refill the total and the grid, then Controla_Botoes(4) to set the
' buttons from the rights held in TbPermissoes. TbPermissoes is loaded in Shown, before any of
' these run.
Imports ADODB
Imports System.Data.OleDb


Public Class frm_Outras_Notas_Parcelas

    ''' <summary>
    ''' Cursor on the installment being edited. Localizar opens it on one row of
    ''' SEL_NOTAS_EMITIDAS_PARCELAS, Gravar opens it empty when it is closed so a row can be added,
    ''' and Novo(2) and FormClosed close it. Gravar writes to whatever row this cursor is on, so it
    ''' must still be positioned on the loaded installment when an existing one is saved.
    ''' </summary>
    Dim TbNotaEmitidaParcelas As New ADODB.Recordset
    ''' <summary>
    ''' Sum of the note's installments; Carrega_Totais_Parcelas opens it once and afterwards only
    ''' requeries it.
    ''' </summary>
    Dim TbNotaEmitida_Total As New ADODB.Recordset
    ''' <summary>
    ''' One row of rights for this form and the logged user (X_INCLUIR, X_ALTERAR, X_EXCLUIR). It is
    ''' read by Controla_Botoes, Relatorio, FormClosing and btn_Excluir_Multiplo_Click, so it has to
    ''' be loaded in Shown before any of them runs.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' Grid row to reselect after the grid is rebound. The double click sets it and Excluir lowers
    ''' it by one; Carrega_Dat_Parcelas ignores it when it falls outside 0 to RowCount - 1, so -1
    ''' simply leaves nothing selected.
    ''' </summary>
    Dim Linha_Atual As Integer
    ''' <summary>
    ''' Index of the first visible grid row, saved before a reload so the scroll position can be
    ''' restored afterwards.
    ''' </summary>
    Dim iTopRow As Integer
    ''' <summary>
    ''' Value text of the installment as Localizar loaded it. Gravar passes it to
    ''' Atualiza_Valor_Parcelas next to the new value, so it must come from the same record that is
    ''' being saved.
    ''' </summary>
    Dim Vl_Parcela_Localizada As String
    ''' <summary>
    ''' Read from the billing settings in Shown; when True, parcel generation passes the best day
    ''' through Calcula_Melhor_Dia_Forma_Pagamento before due dates are built.
    ''' </summary>
    Dim X_Validar_Melhor_Forma_Pagamento As Boolean = False

    ''' <summary>
    ''' Snapshots of the screen fields used for the change history. A length of 1 is the reset state
    ''' and means no earlier snapshot exists to compare against.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String


    ''' <summary>
    ''' Opens the permission row that matches Me.Name and Codigo_Usuario and marks the caption
    ''' read-only when all three rights are False. Because the match is on the form name, renaming
    ''' the form changes which row is found.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        '-----------------------------------------------
        'nome do evento :  Get_Permissao_User   
        '-----------------------------------------------
        '## Objetivo : retorna a permissao de acesso do usuario logado para a tela em questao
        '## entradas   : nome da tabela
        '## saidas    : tabela de permissao recordset ( 1 registro)
        '-----------------------------------------------
        Try

            ' DoEvents lets the status text paint before the query blocks the UI thread; it also
            ' lets other queued events run, and the same pattern recurs throughout the form.
            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()

            With Me.TbPermissoes
                ' The connection and a client-side cursor are set before Abrir_RecordSet opens the
                ' query, so RecordCount and field reads work on the loaded row.
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Dim StrSql As String
            StrSql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, StrSql)
            StrSql = String.Empty

            ' Only when none of the three rights is granted does the caption change; any single
            ' right keeps the normal title.
            If Me.TbPermissoes.Fields("X_INCLUIR").Value = False And Me.TbPermissoes.Fields("X_EXCLUIR").Value = False And Me.TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Me.Text = Me.Text & " - SOMENTE LEITURA"
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Assigns toolbar icons by fixed positions in frm_Principal.img_Menus, so reordering that
    ''' shared list changes every icon here; the navigation bar is given the same list.
    ''' </summary>
    Private Sub Carrega_Imagens()
        '-----------------------------------------------
        'nome do evento:   Carrega_Imagens
        '-----------------------------------------------
        '## Objetivo: 
        '## carrega as imagens no barra menu 
        '-----------------------------------------------
        Try

            Me.Nav_Bar.ImageList = frm_Principal.img_Menus

            Me.btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            Me.btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            Me.btn_Excluir.Image = frm_Principal.img_Menus.Images(2)
            Me.btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            Me.btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            Me.btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            Me.btn_GerarParcelas.Image = frm_Principal.img_Menus.Images(11)
            Me.btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
            Me.btn_Excluir_Multiplo.Image = frm_Principal.img_Menus.Images(127)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets field and button state for three modes: 1 prepares a blank record, 3 enters edit on the
    ''' loaded one, 4 is the browse state after a record is shown. When no right is granted at all,
    ''' the read-only branch runs instead of any mode, and a Comando outside 1, 3 and 4 only updates
    ''' the status text.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        '-----------------------------------------------
        'Nome do evento:  Controla_Botoes
        '-----------------------------------------------
        '## Objetivo: controla botões da barra de navegação
        '##            serve também para gerenciar permissoes de acesso somente leitura
        '## Entrada  : Recordset de permissoes 
        '##          : comando 1 = novo , 3 = alteração, 4 = localizar
        '-----------------------------------------------
        Try

            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()


            ' With every right False, fields go to Habilita_Campo mode 2 and all editing buttons
            ' are turned off, whatever Comando was asked for.
            If Me.TbPermissoes.Fields("X_INCLUIR").Value = False And Me.TbPermissoes.Fields("X_EXCLUIR").Value = False And Me.TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Call Habilita_Campo(2, Me)
                Me.btn_Novo.Enabled = False
                Me.btn_Salvar.Enabled = False
                Me.btn_Editar.Enabled = False
                Me.btn_Excluir.Enabled = False
            Else

                Select Case Comando
                    Case 1 ' novo 

                        ' Without X_INCLUIR, new mode still clears the record and copies the
                        ' header below, but the fields stay in mode 2 and Salvar and Excluir stay
                        ' off.
                        If Me.TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Call Habilita_Campo(1, Me) ' habilita os campos para input de dados
                            Me.btn_Salvar.Enabled = True
                            Me.btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me) ' habilita os campos para input de dados
                            Me.btn_Salvar.Enabled = False
                            Me.btn_Excluir.Enabled = False
                        End If

                        ' Both snapshots go back to the single reset slot, so the first browse
                        ' after a new record only stores a baseline and compares nothing against
                        ' the record shown before.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)
                        Me.btn_Novo.Enabled = False
                        Me.btn_Editar.Enabled = False
                        Me.btn_Cancelar.Enabled = True

                        '
                        Me.ed_NrParcela.Text = ""
                        ' Formata_Campos runs before the header copy so the value fields already
                        ' hold a formatted zero when a new installment starts.
                        Call Formata_Campos()
                        Call Carrega_Dados_Cabecalho()
                        '
                        frm_Principal.ErrorProvider.Clear()

                    ' Without X_ALTERAR this case changes nothing, leaving the buttons as the
                    ' browse mode set them.
                    Case 3 'alterar
                        If Me.TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Call Habilita_Campo(1, Me) ' habilita os campos para input de dados
                            Me.btn_Salvar.Enabled = True
                            Me.btn_Editar.Enabled = False
                            '
                            If Me.TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                Me.btn_Excluir.Enabled = True
                            Else
                                Me.btn_Excluir.Enabled = False
                            End If
                            '
                            Me.btn_Cancelar.Enabled = True
                        End If

                    ' Browse mode: fields locked, Novo and Editar follow their rights, Salvar,
                    ' Excluir and Cancelar off, then the change history step below.
                    Case 4 'localizar
                        Call Habilita_Campo(2, Me) ' desabilita os campos para input de dados 
                        If Me.TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Me.btn_Novo.Enabled = True
                        Else
                            Me.btn_Novo.Enabled = False
                        End If
                        Me.btn_Salvar.Enabled = False
                        If Me.TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Me.btn_Editar.Enabled = True
                        Else
                            Me.btn_Editar.Enabled = False
                        End If
                        Me.btn_Excluir.Enabled = False
                        Me.btn_Cancelar.Enabled = False
                        '
                        frm_Principal.ErrorProvider.Clear()
                        '
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        '
                        If Vetor_Dados_Anterior.Length > 1 Then
                            ' Runs only once an earlier snapshot holds more than the reset slot.
                            ' For example, after Gravar, Localizar reloads the saved row, the
                            ' current screen values and the values from the previous browse go to
                            ' Grava_Vetor_Dados_Tela together with lbl_ID.
                            Call Grava_Vetor_Dados_Tela(Me,
                                                        "TBL_NOTAS_EMITIDAS_PARCELAS",
                                                        Me.lbl_ID.Text,
                                                        Vetor_Dados_Atual,
                                                        Vetor_Dados_Anterior)
                        End If
                        ' The current snapshot becomes the baseline for the next comparison.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Before printing, the note is saved or the user is offered a save, then the report is
    ''' filtered on the whole note, not on one installment.
    ''' </summary>
    Private Sub Relatorio()
        '----------------------------------------------------------
        'Nome do aplicativo : Relatório
        '----------------------------------------------------------
        'objetivo : opções de relatórios do cadastro
        '----------------------------------------------------------
        Try

            ' A non-numeric note code means there is no note yet, so a save is tried first and the
            ' report is dropped if the code is still not numeric afterwards.
            If Not IsNumeric(ed_Nota.Text) Then
                Call Gravar

                If Not IsNumeric(ed_Nota.Text) Then
                    Exit Sub
                End If
            Else
                ' btn_Editar disabled means the form is in new or edit mode, so unsaved changes
                ' may exist; the save prompt appears only for users with X_ALTERAR.
                If Me.TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If Me.btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar()
                        End If
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' The report filter selects every row whose SRE_NOTAS_EMITIDAS.CD_NOTA equals the note
            ' code shown in ed_Nota.
            Ds_Formula_Relatorio = "{SRE_NOTAS_EMITIDAS.CD_NOTA} = " & ed_Nota.Text
            Call Centra_Relatorio("rel_NotaEmitidas.lay", "DADOS DA NOTA FISCAL.", "Relatório de Nota Fiscal", False, 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enters edit mode only after three checks: the parent note's status, the Editar button and
    ''' Verifica_Dias_Alterar_Dados on the registration date.
    ''' </summary>
    Private Sub Alterar()
        '-----------------------------------------------
        'Nome do sub:  Alterar
        '-----------------------------------------------
        'objetivo do sub : habilitar o botao salvar e desabilitar o campo codigo 
        '                  e validar a permissao para acessar ou não a funcionalidade
        '-----------------------------------------------
        Try

            ' Status 2 or 99 on the parent note blocks every change here; Novo and FormClosing
            ' test the same two values.
            If frm_Outras_Notas.ed_Status.Text = 2 Or frm_Outras_Notas.ed_Status.Text = 99 Then
                MsgBox("Atenção... Nota Fiscal Nr. " & ed_Documento.Text & " FINALIZADA OU FATURADA." & vbCr &
                       "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Editar is enabled only in browse mode with X_ALTERAR, so a disabled button means no
            ' record may be edited right now and the call does nothing.
            If Me.btn_Editar.Enabled = False Then
                Exit Sub
            End If

            '<<< INIBE NÍVEIS DE USUÁRIO >>>
            If Not Verifica_Dias_Alterar_Dados(Me, Me.ed_DtCadastro.Text) Then
                Exit Sub
            End If

            ' Reached only when every check above passed; focus goes to the value field if
            ' Habilita_Campo left it enabled.
            Call Controla_Botoes(3)
            If Me.txt_VlParcela.Enabled = True Then
                Me.txt_VlParcela.Focus()
            End If
            '
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Throws away unsaved edits by reloading the installment from the database, or by resetting
    ''' the form when none was loaded.
    ''' </summary>
    Private Sub Cancelar()
        '-----------------------------------------------
        'Nome do sub:  Cancelar
        '-----------------------------------------------
        'objetivo do sub : cancelar operações de inclusão 
        '                  e tratamento com as exclusões de movimento e imagens
        '-----------------------------------------------
        Try


            ' A numeric installment number means a saved row is shown, so it is read again through
            ' Localizar; otherwise the fields are cleared and new mode is set up.
            If IsNumeric(ed_NrParcela.Text) Then
                Codigo_Pesquisado = CLng(ed_NrParcela.Text)
                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If
            '
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected installment, renumbers the remaining ones, reloads the grid,
    ''' recalculates values and returns the form to new mode.
    ''' </summary>
    Private Sub Excluir()
        '-----------------------------------------------
        'Nome do sub:  Excluir
        '-----------------------------------------------
        'objetivo do sub : Excluir o cadastro principal e todos os dependentes 
        '-----------------------------------------------
        Try
            ' Delete is available only when Controla_Botoes enabled the button, which carries the
            ' X_EXCLUIR and read-only rules.
            If Me.btn_Excluir.Enabled = False Then
                Exit Sub
            End If

            ' The installment number comes from Localizar, which runs after a double click on a
            ' grid row.
            If Not IsNumeric(ed_NrParcela.Text) Then
                MsgBox("Nenhuma Parcela Selecionada. Selecione uma Parcela com 2 cliques na Tabela!", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(ed_NrParcela.Text) Then
                If MsgBox("Confirma Exclusão Parcela Nr. : " & ed_NrParcela.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
                ' The busy indicator started here is closed by Carrega_Dat_Parcelas further down.
                Call Loading_Inicia()

                ' The row is matched on both note code and installment number, so only one
                ' installment of this note is removed.
                Call Deleta_Dados("TBL_NOTAS_EMITIDAS_PARCELAS", "(CD_NOTA = " & CLng(ed_Nota.Text) & ") AND (NR_PARCELA = " & CLng(ed_NrParcela.Text) & ")")
                '
                Linha_Atual = Linha_Atual - 1
                ' Closes the gap left by the deletion before the grid and totals are reloaded, so
                ' the grid already shows installments 1 to n.
                Call Atualiza_Numero_Parcelas()
            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            '
            Call Carrega_Dat_Parcelas()
            ' Called with installment "0", previous value "0" and True, unlike the False call in
            ' Gravar, after the grid has been reloaded.
            Call Atualiza_Valor_Parcelas(Me,
                                         ed_Nota.Text,
                                         "0",
                                         frm_Outras_Notas.ed_VlTotalNF.Text,
                                         "0",
                                         dgv_Detalhamento,
                                         st_Status,
                                         True,
                                         frm_Outras_Notas.txt_FrPagto.Text)
            '
            Call Carrega_Totais_Parcelas()
            ' Novo(2) closes the edit cursor so the next save starts from an empty recordset
            ' instead of the deleted row.
            Call Novo(2)
            If Me.txt_VlParcela.Enabled = True Then
                Me.txt_VlParcela.Focus()
            End If
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the fields, writes one installment through the TbNotaEmitidaParcelas cursor, then
    ''' reloads it through Localizar. A non-numeric ed_NrParcela inserts a new row; a numeric one
    ''' updates the row the cursor is already on.
    ''' </summary>
    Private Sub Gravar(Optional ByVal Comando As Byte = Nothing)
        '-----------------------------------------------
        'Nome do sub:  Gravar
        '-----------------------------------------------
        'objetivo do sub : Grava os dados de cadastro
        '-----------------------------------------------
        Try

            ' Salvar is enabled only in new or edit mode with the right granted, so the shortcut
            ' key does nothing in browse mode.
            If Me.btn_Salvar.Enabled = False Then
                Exit Sub
            End If
            '
            SendKeys.Send("{TAB}")

            ' formata alguns campos antes de gravar!
            Call Formata_Campos()

            ' Formata_Campos above turns non-numeric value text into 0, so the CDbl below cannot
            ' fail on empty text. Errors are collected on the ErrorProvider and checked together
            ' further down.
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()
            '
            '<<< CRITICAS NA TELA >>>

            '
            If CDbl(txt_VlParcela.Text) <= 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlParcela, "Valor da Parcela deve ser Maior que Zero.")
            End If
            '
            If Not IsDate(txt_DtVencimento.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "Data de Vencimento Inválida.")
            End If
            '
            If IsDate(ed_DtEmissao.Text) Then
                ' When a date lock applies to the emission date, the save stops silently here.
                If Not Verifica_Dias_Alterar_Dados(Me, Me.ed_DtEmissao.Text) Then
                    Exit Sub
                End If
            End If
            '
            If IsDate(txt_DtVencimento.Text) Then
                ' A due date before the parent note's emission date stops the save at once, before
                ' the combined error check.
                If CDate(txt_DtVencimento.Text) < CDate(frm_Outras_Notas.txt_DtEmissao.Text) Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento não pode ser anterior a Data de Emissão.")
                    Exit Sub
                End If
            End If
            '
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If
            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()
            '
            '<<< INICIO GRAVAÇÃO TABELAS >>>
            Call Loading_Inicia()

            ' The cursor keeps its state between saves: Localizar leaves it open on the loaded
            ' row, and Novo(2) or FormClosed close it.
            Dim StrSql As String

            With TbNotaEmitidaParcelas
                ' When closed, the cursor is opened on CD_NOTA = 0 to get an empty, updatable set
                ' with the table's columns, ready for AddNew.
                If .State = 0 Then
                    StrSql = "SELECT CD_NOTA, " &
                                    "CD_USUARIO, " &
                                    "CD_USUARIOAT, " &
                                    "DT_CADASTRO, " &
                                    "DT_ATUALIZACAO, " &
                                    "DT_VENCIMENTO, " &
                                    "NR_PARCELA, " &
                                    "VL_PARCELA " &
                               "FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS " &
                              "WHERE (CD_NOTA = 0)"
                    .Open(StrSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    StrSql = String.Empty
                End If

                ' A new installment has no number yet, so its number comes from Busca_MaxItem over
                ' this note's rows, and the creating user is stored only on insert.
                If Not IsNumeric(ed_NrParcela.Text) Then
                    .AddNew()
                    'obter o próximo id da tabela
                    ed_NrParcela.Text = Busca_MaxItem("NR_PARCELA", "TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text)
                    .Fields("NR_PARCELA").Value = ed_NrParcela.Text
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If
                ' The note code, updating user, due date, number and value are written on both
                ' insert and update.
                .Fields("CD_NOTA").Value = ed_Nota.Text
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("DT_VENCIMENTO").Value = txt_DtVencimento.Text
                .Fields("NR_PARCELA").Value = ed_NrParcela.Text
                ' CDbl reads the value as formatted by Formata_Campos, so "1.234,50" becomes
                ' 1234.5 under a comma-decimal culture.
                .Fields("VL_PARCELA").Value = CDbl(txt_VlParcela.Text)
                ' The update time is taken from the server through Busca_DataHora_Servidor(4), not
                ' from the local clock.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                .Update()
            End With

            ' lbl_ID is numeric only after Localizar loaded a saved row, so the recalculation runs
            ' when an existing installment is changed, not right after an insert.
            If IsNumeric(lbl_ID.Text) Then
                Call Atualiza_Valor_Parcelas(Me,
                                             ed_Nota.Text,
                                             ed_NrParcela.Text,
                                             frm_Outras_Notas.ed_VlTotalNF.Text,
                                             Vl_Parcela_Localizada,
                                             dgv_Detalhamento,
                                             st_Status,
                                             False,
                                             frm_Outras_Notas.txt_FrPagto.Text)
            End If

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' The saved number is reloaded so lbl_ID, the audit labels and the grid show the
            ' stored row, and Controla_Botoes(4) records the change history.
            Codigo_Pesquisado = CLng(ed_NrParcela.Text)
            Call Localizar()

            Call Carrega_Totais_Parcelas()

            ' When X_Novo_Registro_Item is set, the Novo shortcut is sent so the form moves on to
            ' another new installment right after saving.
            If X_Novo_Registro_Item Then ' se foi clicado novo em outro formulario como novo_devolucao , a tela é encerrada e o registro lançado novamente
                SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
            End If
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' A failed write leaves the cursor in add or edit mode; cancelling it lets the next
            ' save start from a clean cursor.
            If TbNotaEmitidaParcelas.State = 1 AndAlso TbNotaEmitidaParcelas.EditMode <> EditModeEnum.adEditNone Then
                TbNotaEmitidaParcelas.CancelUpdate()
            End If
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the installment whose number is in Codigo_Pesquisado for the note in ed_Nota, fills
    ''' the fields and audit labels, refreshes totals and grid, then sets browse mode.
    ''' </summary>
    Private Sub Localizar()
        Dim StrSql As String
        '-----------------------------------------------
        'Nome do sub:  Localizar
        '-----------------------------------------------
        'objetivo do sub : localiza regsitro de cadastros associados
        '-----------------------------------------------
        Try

            ' Codigo_Pesquisado is numeric, so Nothing compares as 0 and a zero number means there
            ' is nothing to look for.
            If Codigo_Pesquisado = Nothing Then
                Exit Sub
            End If

            ' The fields are reset before loading so values from the previous installment do not
            ' remain when the new row has nulls.
            Call Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Call Loading_Inicia()

            '<<< PRINCIPAL >>>
            With TbNotaEmitidaParcelas
                ' The cursor is reopened for every lookup, which drops any pending change on the
                ' previous row.
                If .State = 1 Then
                    .Close()
                End If
                '
                StrSql = "SELECT CD_NOTA, " &
                                "CD_ID, " &
                                "CD_USUARIO, " &
                                "DS_LOGIN, " &
                                "CD_USUARIOAT, " &
                                "DS_LOGINAT, " &
                                "DT_CADASTRO, " &
                                "DT_ATUALIZACAO, " &
                                "DT_VENCIMENTO, " &
                                "NR_PARCELA, " &
                                "VL_PARCELA " &
                           "FROM DBO.SEL_NOTAS_EMITIDAS_PARCELAS " &
                          "WHERE (NR_PARCELA= " & Codigo_Pesquisado & ") AND" &
                               "(CD_NOTA = " & CLng(ed_Nota.Text) & ")"
                ' After the open, Codigo_Pesquisado is reset to 0 so a later call without a new
                ' number exits at the guard above instead of repeating this search.
                .Open(StrSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                '
                Codigo_Pesquisado = 0
                StrSql = String.Empty
                '
                If .RecordCount <= 0 Then

                    ' No matching row: browse mode is still applied and the busy indicator closed
                    ' here, because the totals reload that would close it is skipped.
                    Call Controla_Botoes(4)
                    Call Loading_Fim()
                    Exit Sub
                Else
                    ' Each field is copied only when it is numeric or a date, so a null column
                    ' leaves the cleared value from Type_Cast.
                    If IsNumeric(.Fields("CD_ID").Value) Then
                        Me.lbl_ID.Text = .Fields("CD_ID").Value
                    End If
                    If IsNumeric(.Fields("NR_PARCELA").Value) Then
                        Me.ed_NrParcela.Text = .Fields("NR_PARCELA").Value
                    End If
                    '
                    If IsNumeric(.Fields("VL_PARCELA").Value) Then
                        txt_VlParcela.Text = .Fields("VL_PARCELA").Value
                    End If
                    If IsDate(.Fields("DT_VENCIMENTO").Value) Then
                        Me.txt_DtVencimento.Text = .Fields("DT_VENCIMENTO").Value
                    End If

                    If IsDate(.Fields("DT_CADASTRO").Value) Then
                        Me.lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                    End If
                    If IsDate(.Fields("DT_ATUALIZACAO").Value) Then
                        Me.lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                    End If

                    ' The date picker follows the text; its ValueChanged handler then writes the
                    ' date back as dd/MM/yyyy.
                    dtp_Vencimento.Value = CDate(txt_DtVencimento.Text)
                    ' Kept as the previous value that Gravar passes to Atualiza_Valor_Parcelas for
                    ' this installment.
                    Vl_Parcela_Localizada = txt_VlParcela.Text

                End If
            End With

            st_Status.Text = "Aguarde... Atualizando Relacionamentos."
            Application.DoEvents()

            'obtem login de cadastro 
            If Not IsDBNull(TbNotaEmitidaParcelas.Fields("DS_LOGIN").Value) Then
                ' Logins come from the view; null logins leave the labels as Type_Cast left them.
                Me.lbl_Usuario.Text = TbNotaEmitidaParcelas.Fields("DS_LOGIN").Value
            End If
            'obtem login de alteração 
            If Not IsDBNull(TbNotaEmitidaParcelas.Fields("DS_LOGINAT").Value) Then
                Me.lbl_UsuarioAt.Text = TbNotaEmitidaParcelas.Fields("DS_LOGINAT").Value
            End If

            ' Refreshes the total and rebinds the grid; Carrega_Dat_Parcelas also ends the busy
            ' indicator started above.
            Call Carrega_Totais_Parcelas()

            ' Browse mode also stores or compares the change-history snapshot of the record just
            ' shown.
            Call Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a blank installment. Comando 0, which for a Byte is the same as Nothing, is the
    ''' user path that checks the Novo button and offers to save; 2 is the path after a deletion and
    ''' closes the edit cursor.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        '-----------------------------------------------
        'nome da rotina :  Novo 
        '-----------------------------------------------
        'objetivo:  Configura o formulario para receber novo cadastro
        '-----------------------------------------------
        Try

            ' A finished or billed parent note (status 2 or 99) blocks new installments here too.
            If frm_Outras_Notas.ed_Status.Text = 2 Or frm_Outras_Notas.ed_Status.Text = 99 Then
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            ' Shown calls Novo(0), so this branch also runs at startup and exits there when
            ' btn_Novo is not enabled.
            If Comando = Nothing Then
                If Me.btn_Novo.Enabled = False Then
                    Exit Sub
                End If
                ' antes de criar novo registro, grava o registro em questão! 
                If Me.btn_Editar.Enabled = False Then
                    ' btn_Editar disabled means new or edit mode with possibly unsaved data, so a
                    ' save is offered before the fields are cleared.
                    If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar()
                    End If
                End If
            End If

            ' Closing the cursor after a deletion makes the next Gravar open a fresh empty set
            ' instead of writing to a deleted row.
            If Comando = 2 Then ' se for cancelar  fecha o cursor para cancelar as alterações  no registro

                If Me.TbNotaEmitidaParcelas.State = 1 Then ' fecha o cursor da tabela principal 
                    Me.TbNotaEmitidaParcelas.Close()
                End If

            End If
            ' Clears the fields, formats the value fields, then Controla_Botoes(1) copies the
            ' header and sets new mode.
            Call Type_Cast(Me)
            Call Formata_Campos()
            Call Controla_Botoes(1)

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the parent note's header into this form; ed_Nota, taken from lbl_Cod, is the key
    ''' every query here filters on.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        '-----------------------------------------------
        'nome da sub:  Carrega_Dados_Cabecalho
        '-----------------------------------------------
        'objetivo:  carrega os dados iniciais de alimentação. 
        '-----------------------------------------------
        Try

            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()


            'NOTA EMITIDA
            Me.ed_Nota.Text = frm_Outras_Notas.lbl_Cod.Text
            ' ed_FrPagto is a copy of the parent's payment form and is what parcel generation and
            ' FormClosing read later.
            Me.ed_Entidade.Text = frm_Outras_Notas.txt_Entidade.Text
            Me.lab_Entidade.Text = frm_Outras_Notas.lbl_Entidade.Text
            Me.ed_Documento.Text = frm_Outras_Notas.ed_Documento.Text
            Me.ed_Especie.Text = frm_Outras_Notas.txt_Especie.Text
            Me.ed_DtEmissao.Text = frm_Outras_Notas.txt_DtEmissao.Text
            Me.ed_Usuario.Text = frm_Outras_Notas.lbl_Usuario.Text
            Me.ed_Carteira.Text = frm_Outras_Notas.txt_Carteira.Text
            Me.lab_Carteira.Text = frm_Outras_Notas.lbl_Carteira.Text
            Me.ed_FrPagto.Text = frm_Outras_Notas.txt_FrPagto.Text
            Me.lab_FrPagto.Text = frm_Outras_Notas.lbl_FrPagto.Text
            ' The parent total copied here is for display; the save and generation code read
            ' frm_Outras_Notas.ed_VlTotalNF directly.
            Me.ed_VlLancamento.Text = frm_Outras_Notas.ed_VlTotalNF.Text


            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Shows the sum of the note's installments, reloads the grid and formats the value fields.
    ''' </summary>
    Private Sub Carrega_Totais_Parcelas()
        '-----------------------------------------------
        'nome da rotina :  Carrega_Totais_Parcelas
        '-----------------------------------------------
        'objetivo: Carrega o total da Parcela em questão
        '-----------------------------------------------
        Try

            st_Status.Text = "Aguarde... Atualizando Totais da Nota Fiscal."
            Application.DoEvents()

            ' The total query is built only while the cursor has no Source, so later calls skip
            ' this block and requery the query from the first call, with the note code it had
            ' then.
            If Me.TbNotaEmitida_Total.Source = "" Then

                With Me.TbNotaEmitida_Total
                    If .State = 1 Then ' fecha o cursor da tabela principal 
                        .Close()
                    End If

                    Dim StrSql As String
                    ' ISNULL turns the empty sum into 0, so a note with no installments shows 0,00
                    ' instead of a null.
                    StrSql = "SELECT ISNULL(SUM(VL_PARCELA),0) AS VL_TOTAL " &
                               "FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS " &
                              "WHERE (CD_NOTA = " & CLng(ed_Nota.Text) & ")"
                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida_Total, StrSql)
                    StrSql = String.Empty
                End With

            End If

            With Me.TbNotaEmitida_Total
                'refresh na tabela.
                .Requery()
                ' Requery refreshes the sum after inserts and deletes made through other commands.
                ed_VlTotal.Text = .Fields("VL_TOTAL").Value
            End With

            'carrega as parcelas da nota 
            Call Carrega_Dat_Parcelas()
            '
            Call Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Carrega_Dat_Parcelas()
        '-----------------------------------------------
        'nome da sub:  Carrega_Dat_Parcelas 
        '-----------------------------------------------
        'objetivo:  carrega as parcelas da nota emitida 
        '-----------------------------------------------
        Try

            ' The grid is refilled on every call from a new DataSet, and the navigation bar and
            ' the grid share one BindingSource so they move together.
            Dim ds As New DataSet
            Dim Bs As New BindingSource
            Dim Tabela As String
            Dim StrSql As String
            '
            Tabela = "SEL_NOTAS_FATURAMENTO_PARCELAS"
            '
            StrSql = "SELECT CD_NOTA, " &
                            "NR_PARCELA, " &
                            "DT_VENCIMENTO, " &
                            "VL_PARCELA, " &
                            "DT_CADASTRO, " &
                            "DT_ATUALIZACAO, " &
                            "DS_LOGIN, " &
                            "DS_LOGINAT " &
                       "FROM DBO.SEL_NOTAS_EMITIDAS_PARCELAS " &
                      "WHERE (CD_NOTA = " & CLng(Me.ed_Nota.Text) & ") ORDER BY NR_PARCELA"

            st_Status.Text = "Aguarde... Pesquisando Parcelas."
            Application.DoEvents()

            Call Loading_Inicia()

            Dim conn As OleDbDataAdapter
            ' The adapter is built from the ADO connection's connection string, so the grid is
            ' filled through the OleDb provider, apart from the ADODB objects used elsewhere.
            conn = New OleDbDataAdapter(StrSql, ConexaoBd.CnBanco.ConnectionString)
            conn.Fill(ds, Tabela)
            '
            Bs.DataSource = ds
            Bs.DataMember = ds.Tables(Tabela).TableName
            ' Rebinding resets selection and scroll, which is why the saved row and top row are
            ' applied again below.
            Nav_Bar.BindingSource = Bs
            dgv_Detalhamento.DataSource = Bs
            '
            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                If dgv_Detalhamento.RowCount > 0 Then
                    'Posiciona o cursor na Linha Atual
                    dgv_Detalhamento.ClearSelection()
                    ' The saved row is reselected only if it still exists after the reload; for
                    ' example, Linha_Atual 3 with only 3 rows (indices 0 to 2) leaves nothing
                    ' selected.
                    If Linha_Atual >= 0 And Linha_Atual < dgv_Detalhamento.RowCount Then
                        dgv_Detalhamento.Rows(0).Selected = False
                        dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                        dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                        ' The top row is restored after the selection so the view scrolls back to
                        ' where the user was.
                        dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow
                    End If
                End If
                dgv_Detalhamento.Focus()
            End If
            '
            Call Loading_Fim()
            '
            StrSql = String.Empty
            '
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Ensures both value fields hold numbers and shows them with the Standard format, which has
    ''' thousands separators and two decimals.
    ''' </summary>
    Private Sub Formata_Campos()
        '-----------------------------------------------
        'Nome do sub:  Formata_Campos
        '-----------------------------------------------
        Try

            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            ' Non-numeric text becomes 0 first, so Format and any later CDbl never see empty text.
            If Not IsNumeric(ed_VlTotal.Text) Then
                ed_VlTotal.Text = 0
            End If

            If Not IsNumeric(txt_VlParcela.Text) Then
                txt_VlParcela.Text = 0
            End If

            ' Standard formatting under a comma-decimal culture turns "1234,5" into "1.234,50".
            txt_VlParcela.Text = Format(txt_VlParcela.Text, "Standard")
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Aligns the first three grid column headers and turns off automatic columns for later
    ''' bindings.
    ''' </summary>
    Private Sub Alinha_Header()
        '-----------------------------------------------
        'Nome do sub:  Aliinha_Header 
        '-----------------------------------------------
        Try
            '
            dgv_Detalhamento.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' Column 2 is right-aligned while columns 0 and 1 are centred.
            dgv_Detalhamento.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers the note's installments 1, 2, 3... in their current order after a deletion.
    ''' </summary>
    Private Sub Atualiza_Numero_Parcelas()
        '------------------------------------------------------------
        'Nome do Objeto  :  Atualiza_Numero_Parcelas
        '------------------------------------------------------------
        'Objetivo        :  Atualizar o Número das Parcelas Quando da Exclusão de Parcelas
        '------------------------------------------------------------

        Try

            ' A local cursor is used so the renumbering does not move TbNotaEmitidaParcelas, the
            ' cursor Gravar writes through.
            Dim TbAtualizaParcela As New ADODB.Recordset

            With TbAtualizaParcela

                Dim StrSql As String
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Ordering by NR_PARCELA makes the new number never greater than the old one, so
                ' an UPDATE never lands on a number a later row still holds, as long as the stored
                ' numbers are distinct and start at 1 or more.
                StrSql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS WHERE (CD_NOTA = " & CLng(ed_Nota.Text) & ") ORDER BY NR_PARCELA"
                Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbAtualizaParcela, StrSql)
                StrSql = String.Empty

                If .RecordCount > 0 Then
                    Dim X_Parcela As Integer = 1
                    .MoveFirst()
                    Do Until .EOF
                        ' Each row is updated by its old number. Example: after deleting 2 from 1,
                        ' 2, 3, 4, the rows 1, 3, 4 become 1, 2, 3 through three UPDATEs.
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_PARCELAS SET NR_PARCELA = " & X_Parcela & " WHERE (CD_NOTA = " & CLng(ed_Nota.Text) & ") AND (NR_PARCELA = " & .Fields("NR_PARCELA").Value & ")")
                        X_Parcela = X_Parcela + 1
                        .MoveNext()
                    Loop
                End If

                ' The list was read before the updates, so the NR_PARCELA values in this cursor
                ' are the old numbers throughout the loop.
                .Close()

            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' EVENTOS

    Private Sub frm_Outras_Notas_Parcelas_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '-----------------------------------------------
        'nome da rotina :   frm_Outras_Notas_Parcelas_FormClosed
        '-----------------------------------------------
        'objetivo:   fecha os recordsets e libera o formulário 
        '-----------------------------------------------
        Try

            ' Each recordset is closed only if open (State 1), then released before Libera_Form
            ' runs for the form.
            If TbNotaEmitidaParcelas.State = 1 Then ' fecha o cursor da tabela principal 
                TbNotaEmitidaParcelas.Close()
            End If

            TbNotaEmitidaParcelas = Nothing

            If TbNotaEmitida_Total.State = 1 Then
                TbNotaEmitida_Total.Close()
            End If

            TbNotaEmitida_Total = Nothing

            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If

            TbPermissoes = Nothing
            '
            Call Libera_Form(Me)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Central dispatcher for the shortcut keys; the toolbar buttons send these same keys, so a
    ''' button and its key follow one path.
    ''' </summary>
    Private Sub frm_Outras_Notas_Parcelas_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '-----------------------------------------------
        'nome da rotina :  frm_Outras_Notas_Parcelas_KeyDown  
        '-----------------------------------------------
        'objetivo:        Trata as teclas de atalho
        '-----------------------------------------------
        Try

            ' e.Shift = 0 means Shift is not held, so Shift with the same key does nothing here;
            ' each branch exits after running so one key triggers one action.
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then ' Novo - ALT + N
                e.Handled = False
                Call Novo(0)
                If Me.txt_VlParcela.Enabled = True Then
                    Me.txt_VlParcela.Focus()
                End If
                Exit Sub
            End If
            '
            If e.KeyCode = Cd_Salvar And e.Shift = 0 Then ' Salvar - ALT + S
                e.Handled = False
                Call Gravar()
                Exit Sub
            End If
            '
            If e.KeyCode = Cd_Imprimir And e.Shift = 0 Then ' Imprimir - ALT + I
                e.Handled = False
                Call Relatorio()
                Exit Sub
            End If
            '
            If e.KeyCode = Cd_Editar And e.Shift = 0 Then ' alterar - ALT + A
                e.Handled = False
                Call Alterar()
                Exit Sub
            End If
            '
            If e.KeyCode = Cd_Excluir And e.Shift = 0 Then ' Excluir - ALT + E
                e.Handled = False
                Call Excluir()
                Exit Sub
            End If
            '
            If e.KeyCode = Cd_Cancelar And e.Shift = 0 Then ' Cancelar - ALT + C
                ' Focus is moved to the value field before Cancelar so the field being left runs
                ' its focus handlers first.
                e.Handled = False
                If Me.txt_VlParcela.Enabled = True Then
                    Me.txt_VlParcela.Focus()
                End If
                Call Cancelar()
                Exit Sub
            End If
            '
            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then ' Ajuda -  ALT + F1
                e.Handled = False
                ' Shows information on the table and the view used by this form.
                Call Informacao_Tabelas(Me, "TBL_NOTAS_EMITIDAS_PARCELAS", "SEL_NOTAS_EMITIDAS_PARCELAS")
                Exit Sub
            End If
            '
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then ' Sair - ALT + Q
                e.Handled = False
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Outras_Notas_Parcelas_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        '-----------------------------------------------
        'nome da rotina :   frm_Outras_Notas_Parcelas
        '-----------------------------------------------
        'objetivo:   com enter passa o foco para o próximo controle 
        '-----------------------------------------------
        Try
            ' Enter_Tab receives every key press on the form.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Startup order matters: rights first, because Novo and Controla_Botoes read TbPermissoes;
    ''' then the cursor connections; then new mode; then the lookup or header and totals load.
    ''' </summary>
    Private Sub frm_Outras_Notas_Parcelas_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        '-----------------------------------------------
        'Nome do sub:  frm_Outras_Notas_Parcelas_Shown  
        '-----------------------------------------------
        'objetivo do sub : inicializa o formulário 
        '-----------------------------------------------
        Try

            ' Loads TbPermissoes for this form.
            Call Get_Permissao_Usuario(TbPermissoes, Me) ' carrega váriavel tbpermissoes 
            Call Dicas_BarraMenu(Me, Me.Nav_Bar) ' carrega dicas para o menu 
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me) ' Carrega as variaveis de filtro
            Call Cria_TxtFoco(Me) ' cria a matriz de controles para filtro 


            'INICIANDO OS RECORDSETS 
            With TbNotaEmitidaParcelas
                ' Both cursors get the shared connection and a client-side cursor before any query
                ' opens them.
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            '
            With TbNotaEmitida_Total
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' The setting is read from the first row of the first table only; with no rows the
            ' flag stays False.
            Dim X_Retorno As New DataSet
            X_Retorno = Get_Configuracoes_Faturamento()
            If X_Retorno.Tables.Count > 0 Then
                If X_Retorno.Tables(0).Rows.Count > 0 Then
                    ' The column value is read as text and converted to Boolean when assigned.
                    X_Validar_Melhor_Forma_Pagamento = X_Retorno.Tables(0).Rows(0)("X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO_OUTRAS_NF").ToString()
                End If
            End If

            'Status não Edição
            Call Novo(0)
            ' The headers are aligned after new mode has been set.
            Call Alinha_Header()
            '
            Select Case frm_Nome
                ' When another form opened this one for a specific installment, that installment
                ' is loaded and the rest of startup is skipped, including the window maximize.
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Call Localizar()
                        Exit Sub
                    End If
            End Select

            ' Normal start: header from the parent note, then the current total and grid.
            Call Carrega_Dados_Cabecalho()
            Call Carrega_Totais_Parcelas()
            '
            If frm_Outras_Notas.ed_Status.Text = 2 Or frm_Outras_Notas.ed_Status.Text = 99 Then
                ' For a finished or billed note the form opens showing installment 1 in browse
                ' mode.
                Codigo_Pesquisado = 1
                Call Localizar()
            End If

            Me.WindowState = FormWindowState.Maximized
            '

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Outras_Notas_Parcelas_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frm_Outras_Notas_Parcelas_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '-----------------------------------------------
        'Nome do sub:  frm_Outras_Notas_Parcelas_FormClosing  
        '-----------------------------------------------
        'objetivo do sub :  sair do formulario 
        '-----------------------------------------------
        Dim X_Mensagem As MsgBoxResult
        '
        Try

            ' An empty grid lets the form close with no checks at all.
            If dgv_Detalhamento.RowCount <= 0 Then
                Exit Sub
            End If

            ' For notes not finished or billed, and where Verifica_Parcelas accepts the payment
            ' form, the installment sum must equal the note total.
            If frm_Outras_Notas.ed_Status.Text <> 2 And frm_Outras_Notas.ed_Status.Text <> 99 Then
                If Verifica_Parcelas(ed_FrPagto.Text) Then
                    ' Example: a total of 1.000,00 with installments summing to 999,99 keeps the
                    ' form open.
                    If CDbl(ed_VlTotal.Text) <> CDbl(frm_Outras_Notas.ed_VlTotalNF.Text) Then
                        MsgBox("Valor da Parcelas não Confere com Total da Nota Fiscal.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        '
                        st_Status.Text = "Pronto."
                        Application.DoEvents()
                        '
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            '<<< PERMISSOES EM USUARIOS >>> 
            If Me.TbPermissoes.Fields("X_Alterar").Value = True Then
                If Me.btn_Editar.Enabled = False Then
                    ' OkCancel (1) plus AbortRetryIgnore (2) adds up to 3, the YesNoCancel style,
                    ' so the dialog shows Yes, No and Cancel, and DefaultButton3 makes Cancel the
                    ' default.
                    X_Mensagem = MsgBox(Me.Text & " não salvo." & vbCr & "Salvar Registro?", MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                    If X_Mensagem = MsgBoxResult.Cancel Then
                        e.Cancel = True
                        Exit Sub
                    ElseIf X_Mensagem = MsgBoxResult.Yes Then
                        Call Gravar()
                    ElseIf X_Mensagem = MsgBoxResult.No Then
                        ' Answering No clears pending field errors so the check below does not
                        ' block closing.
                        frm_Principal.ErrorProvider.Clear()
                        '
                        If e.CloseReason = CloseReason.MdiFormClosing Then
                            Me.Dispose()
                        End If
                    End If
                End If

                ' This overrides e.Cancel, so closing is blocked whenever errors remain, such as
                ' after a Yes whose save failed validation.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the Novo shortcut so the click runs through KeyDown like the key itself.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As System.Object, e As System.EventArgs) Handles btn_Novo.Click
        '-----------------------------------------------
        'Nome do Evento: btn_Novo_Click
        '-----------------------------------------------
        'objetivo do Evento : aciona o botão novo
        '-----------------------------------------------
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the Editar shortcut, handled by KeyDown as Alterar.
    ''' </summary>
    Private Sub btn_Editar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Editar.Click
        '-----------------------------------------------
        'Nome do Evento: btn_Editar_Click
        '-----------------------------------------------
        'objetivo do Evento : aciona o botão editar
        '-----------------------------------------------
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the Excluir shortcut, handled by KeyDown as Excluir.
    ''' </summary>
    Private Sub btn_Excluir_Click(sender As System.Object, e As System.EventArgs) Handles btn_Excluir.Click
        '-----------------------------------------------
        'Nome do Evento: btn_Excluir_Click
        '-----------------------------------------------
        'objetivo do Evento : aciona o botão excluir
        '-----------------------------------------------
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the print shortcut, handled by KeyDown as Relatorio.
    ''' </summary>
    Private Sub btn_Imprimir_Click(sender As System.Object, e As System.EventArgs) Handles btn_Imprimir.Click
        '-----------------------------------------------
        'Nome do Evento: btn_Imprimir_Click
        '-----------------------------------------------
        'objetivo do Evento : aciona o botão imprimir
        '-----------------------------------------------
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the save shortcut, handled by KeyDown as Gravar.
    ''' </summary>
    Private Sub btn_Salvar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Salvar.Click
        '-----------------------------------------------
        'Nome do Evento: btn_Salvar_Click
        '-----------------------------------------------
        'objetivo do Evento : aciona o botão salvar
        '-----------------------------------------------
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the cancel shortcut, handled by KeyDown as Cancelar.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Cancelar.Click
        '-----------------------------------------------
        'Nome do Evento: btn_Cancelar_Click
        '-----------------------------------------------
        'objetivo do Evento : aciona o botão cancelar
        '-----------------------------------------------
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the key that Busca_Descricao_Tecla returns for Cd_Ajuda.
    ''' </summary>
    Private Sub btn_Ajuda_Click(sender As System.Object, e As System.EventArgs) Handles btn_Ajuda.Click
        '-----------------------------------------------
        'Nome do Evento: btn_Ajuda_Click
        '-----------------------------------------------
        'objetivo do Evento : aciona o botão ajuda
        '-----------------------------------------------
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the table-information shortcut, handled by KeyDown.
    ''' </summary>
    Private Sub btn_Informacao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Informacao.Click
        '-----------------------------------------------
        'Nome do Evento: btn_Informacao_Click
        '-----------------------------------------------
        'objetivo do Evento : aciona o botão informações
        '-----------------------------------------------
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the exit shortcut, which closes the form and so runs FormClosing.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As System.Object, e As System.EventArgs) Handles btn_Sair.Click
        '-----------------------------------------------
        'Nome do Evento: btn_Sair_Click
        '-----------------------------------------------
        'objetivo do Evento : aciona o botão sair
        '-----------------------------------------------
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlParcela_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_VlParcela.GotFocus
        '-----------------------------------------------
        'nome do evento:   txt_VlParcela_GotFocus
        '-----------------------------------------------
        'objetivo do Evento : foco no campo txt_VlParcela
        '-----------------------------------------------
        Try

            ' Calls ComFocus for the value field with the hint text and 0.
            Call ComFocus(txt_VlParcela, "Informa a Quantidade.", 0)
            '
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlParcela_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlParcela.KeyPress
        ' Each typed character is replaced by the code NumerosD returns for it and the current
        ' text of the focused control.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlParcela_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlParcela.LostFocus
        '-----------------------------------------------
        'nome do evento:   txt_VlParcela_LostFocus
        '-----------------------------------------------
        'objetivo do Evento: retira o foco campo txt_VlParcela
        '-----------------------------------------------
        Try

            ' Calls SemFocus for the value field with 1.
            Call SemFocus(txt_VlParcela, 1)
            '
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Formats the value and clears its error when it is positive; a zero or negative value keeps
    ''' whatever error is on the field, and Gravar sets one itself.
    ''' </summary>
    Private Sub txt_VlParcela_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlParcela.Validating
        '-----------------------------------------------
        'nome do evento:   txt_VlParcela_Validating
        '-----------------------------------------------
        'objetivo do evento: validação do campo txt_VlParcela
        '-----------------------------------------------
        Try

            ' When the text equals txt_DescCampo, no formatting or error change happens.
            If txt_VlParcela.Text = txt_DescCampo Then Exit Sub
            Call Formata_Campos()
            '
            If CDbl(txt_VlParcela.Text) > 0 Then
                ' An empty message removes the error from the field.
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlParcela, "")
                Exit Sub
            End If
            '
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtVencimento_GotFocus(sender As Object, e As EventArgs) Handles txt_DtVencimento.GotFocus
        '--------------------------------------------------------------------
        'Nome do evento:   txt_DtVencimento_GotFocus
        '--------------------------------------------------------------------
        'OBJETIVO: Foco no campo txt_DtVencimento
        '--------------------------------------------------------------------
        Call ComFocus(txt_DtVencimento, "Data de Vencimento da Parcela.", 0)
        '
    End Sub

    Private Sub txt_DtVencimento_LostFocus(sender As Object, e As EventArgs) Handles txt_DtVencimento.LostFocus
        '--------------------------------------------------------------------
        'Nome do evento:   txt_DtVencimento_LostFocus 
        '--------------------------------------------------------------------
        'OBJETIVO: Retira o foco do campo txt_DtVencimento
        '--------------------------------------------------------------------
        Call SemFocus(txt_DtVencimento, 1)
        '
    End Sub

    ''' <summary>
    ''' Enter on the due date offers to save. Empty text goes straight to the prompt, since Gravar
    ''' marks the missing date itself.
    ''' </summary>
    Private Sub txt_DtVencimento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_DtVencimento.KeyDown
        '--------------------------------------------------------------------
        'Nome do evento:   txt_DtVencimento_KeyDown 
        '--------------------------------------------------------------------
        'OBJETIVO: Tecla Enter para Gravar
        '--------------------------------------------------------------------
        If e.KeyCode = Keys.Enter Then
            If Trim(txt_DtVencimento.Text) = "" Then
                If MsgBox("Confirma Gravar Parcela?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    Call Gravar()
                End If
            Else
                ' A non-empty date must pass Format_Data before the save prompt appears.
                If Format_Data(txt_DtVencimento, txt_DtVencimento.Text) Then
                    If MsgBox("Confirma Gravar Parcela?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each typed character is replaced by the code Numeros returns for it.
    ''' </summary>
    Private Sub txt_DtVencimento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtVencimento.KeyPress
        '--------------------------------------------------------------------
        'Nome do evento:   txt_DtVencimento_KeyPress
        '--------------------------------------------------------------------
        'OBJETIVO: Teclas Permitidas no Campo txt_DtVencimento (Números e /)
        '--------------------------------------------------------------------
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Empty dates mark an error but let focus leave; a date that fails Format_Data cancels
    ''' validation and keeps focus in the field.
    ''' </summary>
    Private Sub txt_DtVencimento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtVencimento.Validating
        '--------------------------------------------------------------------
        'Nome do evento:   txt_DtVencimento_Validating
        '--------------------------------------------------------------------
        'OBJETIVO: Validação do Campo txt_DtVencimento (Obrigatório)
        '--------------------------------------------------------------------
        Try
            If txt_DtVencimento.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento é Obrigatório.")
                Exit Sub
            End If
            '
            If Trim(txt_DtVencimento.Text) <> "" Then ' só vai consistir se diferente de espaço 
                ' Trimmed text is checked, so a date of only spaces goes through Format_Data
                ' rather than the empty-text branch.
                If Not Format_Data(txt_DtVencimento, txt_DtVencimento.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            '
            'Carrega Parcela
            dtp_Vencimento.Value = CDate(txt_DtVencimento.Text)
            '
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Set while parcel generation runs. The DoEvents calls inside it let another click arrive, and
    ''' this flag makes that second click return at once; Finally clears it even on error.
    ''' </summary>
    Private Gerando_Parcelas As Boolean = False

    ''' <summary>
    ''' Creates all installments for a note that has none, from the payment form's day list: it
    ''' adjusts the note value for Funrural and surcharges, splits it evenly, adds the leftover
    ''' through CalcularValorAjusteParcela and inserts one row per day entry.
    ''' </summary>
    Private Sub btn_GerarParcelas_Click(sender As System.Object, e As System.EventArgs) Handles btn_GerarParcelas.Click
        '-----------------------------------------------
        'Nome do sub:  btn_GerarParcelas_Click
        '-----------------------------------------------
        'objetivo do sub : gera as parcelas conforme a forma de pagamento
        '-----------------------------------------------
        Dim X_Valor_Parcela As Double
        Dim X_Valor_SemDiferenca As Double
        '
        If Gerando_Parcelas Then Exit Sub
        ' The flag is set before the Try so the Finally below always clears it.
        Gerando_Parcelas = True
        Try

            ' Generation runs only when the grid is empty; existing installments have to be
            ' deleted first.
            If dgv_Detalhamento.RowCount > 0 Then
                Exit Sub
            End If
            '
            If Not IsNumeric(ed_FrPagto.Text) Then
                Exit Sub
            End If

            Dim X_VlNota As Double
            ' The starting value is the parent note's total, read at the moment of the click.
            X_VlNota = CDbl(frm_Outras_Notas.ed_VlTotalNF.Text)
            
            
            st_Status.Text = "Aguarde... Verificando Valor Adicional."
            Application.DoEvents()
            '
            Dim X_VlAdicional As String
            ' The fixed amount and the percentage both come from the payment form record;
            ' non-numeric results become 0.
            X_VlAdicional = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_ADICIONAL_PARCELAS", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & CLng(frm_Outras_Notas.txt_FrPagto.Text), "", "", False)
            If Not IsNumeric(X_VlAdicional) Then
                X_VlAdicional = "0"
            End If
            '
            st_Status.Text = "Aguarde... Verificando % Adicional."
            Application.DoEvents()
            '
            Dim X_PrAdicional As String
            X_PrAdicional = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_ADICIONAL_PARCELAS", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & CLng(frm_Outras_Notas.txt_FrPagto.Text), "", "", False)
            If Not IsNumeric(X_PrAdicional) Then
                X_PrAdicional = "0"
            End If
            '
            st_Status.Text = "Aguarde... Verificando Método Títulos Vencidos Fim Semana."
            Application.DoEvents()
            '
            Dim X_Metodo_Titulos As String
            ' The weekend rule uses ed_FrPagto, the header copy of the parent's payment form.
            X_Metodo_Titulos = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_METODO_TITULOS_VENCIDO_FIM_SEMANA", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & CLng(ed_FrPagto.Text), "", "", False)
            If Not IsNumeric(X_Metodo_Titulos) Then
                X_Metodo_Titulos = "0"
            End If
            '
            Dim X_PrCapitalFunrural As String
            Dim X_VlCapitalFunrural As String
            ' Funrural is deducted only when the note carries it and the entity has a capital
            ' quota percentage.
            If CDbl(frm_Outras_Notas.ed_VlFunrural.Text) > 0 Then
                st_Status.Text = "Aguarde... Verificando % Cota Capital Funrural."
                Application.DoEvents()
                '
                X_PrCapitalFunrural = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_COTA_CAPITAL_FUNRURAL", "TBL_ENTIDADES", "CD_ENTIDADE = " & CLng(frm_Outras_Notas.txt_Entidade.Text), "", "", False)
                If Not IsNumeric(X_PrCapitalFunrural) Then
                    X_PrCapitalFunrural = "0"
                End If
                '
                If CDbl(X_PrCapitalFunrural) > 0 Then
                    ' Example: total 1.000,00, Funrural 15,00, products 1.000,00 and 2% quota give
                    ' 1.000,00 - 15,00 - 20,00 = 965,00 to split.
                    X_VlNota = X_VlNota - CDbl(frm_Outras_Notas.ed_VlFunrural.Text)
                    X_VlCapitalFunrural = CDbl(frm_Outras_Notas.ed_VlProdutos.Text) * X_PrCapitalFunrural / 100
                    X_VlNota = X_VlNota - X_VlCapitalFunrural
                End If
            End If
            '
            If X_VlNota = 0 Then
                ' With a zero value after deductions nothing is generated.
                MsgBox("Valor Total Igual a Zero.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If
            '
            If CDbl(X_PrAdicional) > 0 Then
                ' The percentage surcharge is applied to the whole value before splitting.
                ' Example: 965,00 with 5% becomes 965,00 + 48,25 = 1.013,25.
                X_VlNota = X_VlNota + (X_VlNota * CDbl(X_PrAdicional) / 100)
            End If
            '
            st_Status.Text = "Aguarde... Gerando Parcelas."
            Application.DoEvents()
            '
            Dim X_Itens As New ADODB.Recordset
            Dim StrSql As String
            With X_Itens
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                '
                StrSql = "SELECT CD_ITEM, " &
                                "NR_DIAS " &
                           "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS " &
                          "WHERE (CD_FORMA_PAGAMENTO = " & CLng(ed_FrPagto.Text) & ")"
                ' Each row is one installment: CD_ITEM becomes its NR_PARCELA and NR_DIAS its
                ' offset from the emission date.
                Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, X_Itens, StrSql)
                StrSql = String.Empty
                '
                If .RecordCount > 0 Then
                    'Calcula Valor da Parcela
                    If X_VlNota > 0 Then
                        ' The value is split evenly over the number of day entries, using Truncate
                        ' with 2.
                        X_Valor_Parcela = (Truncate(X_VlNota / X_Itens.RecordCount, 2))
                        ' The value is cut at two characters after the comma position found in its
                        ' Standard text. With a comma-decimal culture, 333,33 gives "333,33",
                        ' comma at 4, and keeps 6 characters.
                        X_Valor_Parcela = Microsoft.VisualBasic.Left(X_Valor_Parcela, InStr(1, Format(X_Valor_Parcela, "Standard"), ",", 0) + 2)
                        ' The leftover of the split: with 1.000,00 over 3 installments of 333,33,
                        ' the leftover is 1.000,00 - 999,99 = 0,01.
                        X_Valor_SemDiferenca = Format(X_VlNota - (X_Valor_Parcela * X_Itens.RecordCount), "0.00")
                    End If
                    '
                    Dim Diferenca_Parcela As Double
                    '
                    If X_Valor_Parcela > 0 Then
                        ' The best day comes from the entity as a two-digit text; "00" turns off
                        ' the day adjustment below.
                        Dim Parcela_Dia_Melhor As String = Format(Calcula_Melhor_Dia(CLng(frm_Outras_Notas.txt_Entidade.Text)), "00")
                        ' This payment form flag goes with each CD_ITEM to
                        ' CalcularValorAjusteParcela, whose result is added to that installment's
                        ' value.
                        Dim X_PrimeiraParcelaComDiferenca As Boolean = retornarValorConsulta(Of Boolean)(String.Format("SELECT X_GERAR_DIFERENCA_PRIMEIRA_PARCELA FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = {0}", CLng(ed_FrPagto.Text)), False, False)
                        '
                        If X_Validar_Melhor_Forma_Pagamento Then
                            ' Runs only when the billing setting read in Shown is True, and
                            ' receives the best-day text before the loop.
                            Calcula_Melhor_Dia_Forma_Pagamento(frm_Outras_Notas.txt_FrPagto.Text, Parcela_Dia_Melhor)
                        End If
                        '
                        Do While Not .EOF
                            '
                            Diferenca_Parcela = Funcoes.CalcularValorAjusteParcela(X_Valor_SemDiferenca, CType(.Fields("CD_ITEM").Value, Long), X_PrimeiraParcelaComDiferenca)
                            '
                            Dim Campo_Data As String
                            ' The base due date is the parent note's emission date plus the
                            ' entry's NR_DIAS.
                            Campo_Data = CDate(frm_Outras_Notas.txt_DtEmissao.Text).AddDays(.Fields("Nr_Dias").Value)
                            '
                            'Caso Parcela_Dia_Melhor seja Diferente de Zero, Valida se Existe Esse Dia no Mês
                            If IsNumeric(Parcela_Dia_Melhor) Then
                                ' A positive best day replaces the day of that due date and keeps
                                ' its month and year.
                                If Parcela_Dia_Melhor > 0 Then
                                    '
                                    Dim Setar_Dia As String
                                    Dim Setar_Mes As String
                                    Dim Setar_Ano As String
                                    Dim Ultimo_Dia_Mes As String
                                    '
                                    Setar_Dia = Parcela_Dia_Melhor
                                    Setar_Mes = DatePart(DateInterval.Month, CDate(Campo_Data))
                                    Setar_Ano = DatePart(DateInterval.Year, CDate(Campo_Data))
                                    ' Days beyond the month's end are clamped: a best day of 31 in
                                    ' a 30-day month gives day 30.
                                    Ultimo_Dia_Mes = Date.DaysInMonth(Setar_Ano, Setar_Mes)
                                    '
                                    If Setar_Dia > Ultimo_Dia_Mes Then
                                        ' Setar_Dia and Ultimo_Dia_Mes are strings, so this
                                        ' comparison is made by Visual Basic's conversion rules
                                        ' rather than on integers.
                                        Setar_Dia = Ultimo_Dia_Mes
                                    End If
                                    '
                                    Campo_Data = Setar_Dia & "/" & Setar_Mes & "/" & Setar_Ano
                                    '
                                    Call Calcula_Vencimento_Titulo_Fim_Semana(Me, X_Metodo_Titulos, ed_FrPagto.Text, Campo_Data)
                                    '
                                    ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_EMITIDAS_PARCELAS " & _
                                                                  "(    CD_NOTA, " & _
                                                                  "     CD_USUARIO, " & _
                                                                  "    CD_USUARIOAT, " & _
                                                                  "      NR_PARCELA, " & _
                                                                  "     DT_ATUALIZACAO, " & _
                                                                  "                     " & _
                                                                  "        DT_VENCIMENTO, " & _
                                                                  "           VL_PARCELA) " & _
                                                            "VALUES " & _
                                                                       "(" & CLng(ed_Nota.Text) & ", " & _
                                                                            Codigo_Usuario & ", " & _
                                                                            Codigo_Usuario & ", " & _
                                                                                  .Fields("Cd_Item").Value & ", " & _
                                                                                  "CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4).AddDays(.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), " & _
                                                                                  "CONVERT(DATETIME, '" & Format(CDate(Campo_Data), "yyyy/MM/dd") & "',102), " & _
                                                                                  Replace(X_Valor_Parcela + Diferenca_Parcela + CDbl(X_VlAdicional), ",", ".") & ")")
                                Else
                                    ' Best day 0: the base due date goes to the weekend rule
                                    ' unchanged.
                                    Call Calcula_Vencimento_Titulo_Fim_Semana(Me, X_Metodo_Titulos, ed_FrPagto.Text, Campo_Data)
                                    '
                                    ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_EMITIDAS_PARCELAS " & _
                                                                  "(    CD_NOTA, " & _
                                                                  "     CD_USUARIO, " & _
                                                                  "    CD_USUARIOAT, " & _
                                                                  "      NR_PARCELA, " & _
                                                                  "     DT_ATUALIZACAO, " & _
                                                                  "          " & _
                                                                  "         DT_VENCIMENTO, " & _
                                                                  "           VL_PARCELA) " & _
                                                            "VALUES " & _
                                                                       "(" & CLng(ed_Nota.Text) & ", " & _
                                                                            Codigo_Usuario & ", " & _
                                                                            Codigo_Usuario & ", " & _
                                                                                  .Fields("Cd_Item").Value & ", " & _
                                                                                  "CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4).AddDays(.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), " & _
                                                                                  "CONVERT(DATETIME, '" & Format(CDate(Campo_Data), "yyyy/MM/dd") & "',102), " & _
                                                                                  Replace(X_Valor_Parcela + Diferenca_Parcela + CDbl(X_VlAdicional), ",", ".") & ")")
                                End If
                            Else
                                ' Non-numeric best day: same path as best day 0.
                                Call Calcula_Vencimento_Titulo_Fim_Semana(Me, X_Metodo_Titulos, ed_FrPagto.Text, Campo_Data)
                                '
                                ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_EMITIDAS_PARCELAS " & _
                                                              "(    CD_NOTA, " & _
                                                              "     CD_USUARIO, " & _
                                                              "    CD_USUARIOAT, " & _
                                                              "      NR_PARCELA, " & _
                                                              "     DT_ATUALIZACAO, " & _
                                                              "                     " & _
                                                              "        DT_VENCIMENTO, " & _
                                                              "           VL_PARCELA) " & _
                                                        "VALUES " & _
                                                                   "(" & CLng(ed_Nota.Text) & ", " & _
                                                                        Codigo_Usuario & ", " & _
                                                                        Codigo_Usuario & ", " & _
                                                                              .Fields("Cd_Item").Value & ", " & _
                                                                              "CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4).AddDays(.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), " & _
                                                                              "CONVERT(DATETIME, '" & Format(CDate(Campo_Data), "yyyy/MM/dd") & "',102), " & _
                                                                              Replace(X_Valor_Parcela + Diferenca_Parcela + CDbl(X_VlAdicional), ",", ".") & ")")
                            End If

                            '
                            .MoveNext()
                        Loop
                    Else
                        ' With no per-installment value, for example a negative note value after
                        ' deductions, nothing is inserted.
                        MsgBox("Documento sem Valor Financeiro.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    End If
                    '
                    X_Valor_Parcela = 0
                    ' The totals reload below runs whether or not rows were inserted, so the grid
                    ' and total reflect the result.
                    X_Valor_SemDiferenca = 0
                    Diferenca_Parcela = 0
                End If
                '
                Call Carrega_Totais_Parcelas()
                '
                .Close()
                ' The local day list is closed above before it is released.
                X_Itens = Nothing
            End With
            '
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            ' Cleared on every exit path, including the early Exit Sub cases, which leave through
            ' the Finally.
            Gerando_Parcelas = False
        End Try
    End Sub

    ''' <summary>
    ''' Loads the clicked installment and puts the grid back where it was, because Localizar rebinds
    ''' the grid.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As System.EventArgs) Handles dgv_Detalhamento.DoubleClick
        '-----------------------------------------------
        'nome do evento:   dgv_Detalhamento_DoubleClick
        '-----------------------------------------------
        'objetivo do Evento : Dados dos itens
        '-----------------------------------------------
        Try
            With dgv_Detalhamento
                ' The scroll position is saved first, since rebinding resets it.
                iTopRow = .FirstDisplayedScrollingRowIndex

                If dgv_Detalhamento.RowCount <= 0 Then
                    Exit Sub
                End If

                ' The installment number is read from the NR_PARCELA column by name, so renaming
                ' that view column changes what the lookup finds.
                Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("NR_PARCELA").Value
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index
                Call Localizar()

                ' The top row and the selected cell are restored after Localizar rebound the grid.
                .FirstDisplayedScrollingRowIndex = iTopRow
                dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
        '-----------------------------------------------
        'nome do evento:   btn_Historico_Alteracoes_Click
        '-----------------------------------------------
        'objetivo do Evento : Histórico de alterações
        '-----------------------------------------------
        If IsNumeric(Me.lbl_ID.Text) Then
            ' Sets the shared frm_Nome to this form's name when a saved installment is shown.
            frm_Nome = Me.Name
        End If
    End Sub

    Private Sub dtp_Vencimento_ValueChanged(sender As Object, e As EventArgs) Handles dtp_Vencimento.ValueChanged
        '-----------------------------------------------
        'nome do evento:   dtp_Vencimento_ValueChanged
        '-----------------------------------------------
        'objetivo do Evento : Seta Valor da Data do Vencimento
        '-----------------------------------------------
        txt_DtVencimento.Text = Format(dtp_Vencimento.Value, "dd/MM/yyyy")
        '
    End Sub

    Private Sub btn_Excluir_Multiplo_Click(sender As Object, e As EventArgs) Handles btn_Excluir_Multiplo.Click
        '-----------------------------------------------
        'Nome do Evento:   btn_Excluir_Multiplo_Click
        '-----------------------------------------------
        'objetivo do Evento : Excluir Todas as Parcelas
        '-----------------------------------------------
        Try
            ' Alterar applies the status, permission and date locks. If Editar is still enabled
            ' afterwards, one of them refused the change and nothing is deleted. With Editar
            ' already disabled Alterar checks no right, so the right to change is checked here.
            If Me.btn_Editar.Enabled = False And Me.TbPermissoes.Fields("X_ALTERAR").Value = False Then Exit Sub
            Call Alterar()
            ' An Editar still enabled after Alterar means edit mode was refused, so nothing is
            ' deleted.
            If Me.btn_Editar.Enabled = True Then Exit Sub
            '
            If dgv_Detalhamento.RowCount <= 0 Then
                Exit Sub
            End If
            '
            If MsgBox("Confirma Exclusão de Todas as Parcelas?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If

            Dim X_Contador_Linhas As Integer
            ' The grid is not rebound inside the loop, so row indices stay stable while each row's
            ' NR_PARCELA is deleted for this note.
            For X_Contador_Linhas = 0 To dgv_Detalhamento.RowCount - 1
                st_Status.Text = "Aguarde... Excluíndo Dados."
                Application.DoEvents()
                ' Each row is deleted by note code and installment number; the remaining set is
                ' empty afterwards, so no renumbering is needed.
                Call Deleta_Dados("TBL_NOTAS_EMITIDAS_PARCELAS",
                                  "(CD_NOTA = " & CLng(ed_Nota.Text) & ") AND " &
                                  "(NR_PARCELA = " & dgv_Detalhamento.Rows(X_Contador_Linhas).Cells("NR_PARCELA").Value & ")")
            Next
            '
            MsgBox("EXCLUSÃO DOS DADOS EFETUADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)
            '
            Call Carrega_Totais_Parcelas()
            ' Novo(2) closes the edit cursor so no save can write to a deleted row.
            Call Novo(2)
            If Me.txt_VlParcela.Enabled = True Then
                Me.txt_VlParcela.Focus()
            End If
            st_Status.Text = "Pronto."
            '
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
