' Maintains the instalment schedule (TBL_PDV_PARCELAS) of the sale whose number is shown in
' frm_Principal.st_PDV, letting the user add, edit, delete, renumber and auto-generate
' instalments. Load creates the repositories. Shown reads the user's permissions, attaches the two
' working recordsets to CnBanco and starts in new-record mode, then loads either one instalment or
' the header and totals. Toolbar buttons only send their configured shortcut key, so every action
' runs through KeyDown into Novo, Gravar, Alterar, Excluir or Cancelar. Selecting a grid row
' passes its number through the shared Codigo_Pesquisado to Localizar, which fills the fields and
' returns the form to view mode through Controla_Botoes(4). Closing is refused while the
' instalment sum differs from the sale total for payment methods that Verifica_Parcelas accepts.
Imports ADODB
Imports System.ComponentModel
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Repositorio.Financeiro
Imports Mivorio.Empresarial.Repositorio.PDV
Imports System.Linq

Public Class frm_Financeiro_Forma_Pagamento_Parcelas
    ''' <summary>
    ''' Edit recordset for a single instalment. Localizar opens it on the selected row, and Gravar
    ''' opens it on the CD_PDV = 0 query for inserts. Novo(2) and FormClosed close it. Gravar reads
    ''' its State (0 closed, 1 open) to decide whether it must be reopened before writing.
    ''' </summary>
    Dim TbNFEntradaParcelas As New ADODB.Recordset
    ''' <summary>
    ''' Single-row recordset holding the sum of this sale's instalments. Carrega_Totais_Parcelas
    ''' opens it only while its Source is still empty and requeries it on every later call.
    ''' </summary>
    Dim TbNFEntrada_Total As New ADODB.Recordset
    ''' <summary>
    ''' Filled by Get_Permissao_User when the form is shown. Controla_Botoes, FormClosing and the
    ''' delete-all button read its X_INCLUIR, X_ALTERAR and X_EXCLUIR fields, so they depend on
    ''' Shown having run first.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset
    ''' <summary>
    ''' Grid row index recorded on double-click and lowered by one after a single deletion.
    ''' </summary>
    Dim Linha_Atual As Integer
    ''' <summary>
    ''' Instalment value as Localizar loaded it. Gravar passes it to Atualiza_Valor_Parcelas as the
    ''' value before the edit when an existing row is saved.
    ''' </summary>
    Dim Vl_Parcela_Localizada As String
    Dim X_Permite_Alterar_OC_Autorizada As Boolean
    ''' <summary>
    ''' Screen snapshots used for the change history. Controla_Botoes(1) shrinks both to one
    ''' element. Controla_Botoes(4) writes history only after a snapshot with more than one element
    ''' has been stored as the previous one.
    ''' </summary>
    Dim Vetor_Dados_Atual() As String = New String(0) {}
    Dim Vetor_Dados_Anterior() As String = New String(0) {}
    ''' <summary>
    ''' Both repositories are created in the Load handler. Gravar and Excluir use them only when the
    ''' financial configuration has RecalcularParcelas set.
    ''' </summary>
    Private _repositorioPdv As PdvRepositorio
    Private _repositorioFinanceiro As FinanceiroRepositorio

    ''' <summary>
    ''' Queries the permission view for this form's Name and the logged-in Codigo_Usuario and keeps
    ''' the row in TbPermissoes for later checks. When include, delete and alter are all False, " -
    ''' SOMENTE LEITURA" is appended to the caption. The function never assigns a return value.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte
        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()

            With TbPermissoes
                ' The connection and client-side cursor must be set before the recordset is
                ' opened, because the open call receives only the query.
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClientBatch

                Dim szSQL As String = "SELECT * " &
                                      "  FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS " &
                                      " WHERE (DS_NOMEFORM = '" & Name & "')" &
                                      "   AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, TbPermissoes, szSQL)
                szSQL = String.Empty
                ' The same three-flag test appears again in Controla_Botoes, where it disables
                ' every editing button.
                If TbPermissoes.Fields("X_INCLUIR").Value = False And
                   TbPermissoes.Fields("X_EXCLUIR").Value = False And
                   TbPermissoes.Fields("X_ALTERAR").Value = False Then

                    Text = Text & " - SOMENTE LEITURA"

                End If

            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Assigns toolbar icons by fixed positions in frm_Principal.img_Menus, so reordering that
    ''' image list changes which icon each button shows.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus

            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(2)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_GerarParcelas.Image = frm_Principal.img_Menus.Images(11)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
            btn_Excluir_Multiplo.Image = frm_Principal.img_Menus.Images(127)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets field and button state for a mode code: 1 for a new record, 3 for editing and 4 for
    ''' viewing a loaded or empty record. Users with none of the three permissions get locked fields
    ''' and disabled editing buttons, whatever the code. Any other code only updates the status
    ''' text.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try

            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            If TbPermissoes.Fields("X_INCLUIR").Value = False And
               TbPermissoes.Fields("X_EXCLUIR").Value = False And
               TbPermissoes.Fields("X_ALTERAR").Value = False Then

                Call Habilita_Campo(2, Me)

                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    'NOVO
                    Case 1

                        ' With include permission, both Salvar and Excluir are enabled in new
                        ' mode. Excluir on an unsaved form only asks "Cancelar Cadastro?" when no
                        ' sale number is present, and otherwise stops because no instalment number
                        ' is set.
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then

                            Call Habilita_Campo(1, Me)

                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else

                            Call Habilita_Campo(2, Me)

                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        ' Resetting both snapshots means the next Controla_Botoes(4) stores a
                        ' baseline without writing history, so loading a record after starting a
                        ' new one is not logged as a change.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        ' Clearing the instalment number is what marks the form as new. Gravar,
                        ' Excluir and Cancelar all test IsNumeric on this box to choose between
                        ' insert and update.
                        ed_NrParcela.Text = ""

                        Call Formata_Campos()
                        Call Carrega_Dados_Cabecalho()

                        frm_Principal.ErrorProvider.Clear()

                        'EDITAR
                    Case 3

                        ' Without alter permission this case changes nothing, so btn_Editar stays
                        ' enabled. The delete-all handler uses that to detect a refused edit.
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
                        End If

                        'NAO EXISTE_COMANDO PARA ESTA OPCAO DA FUNCTION DEVERA SER INVOCADA APENAS NA CARGA DO FORMULARIO 
                    Case 4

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

                        frm_Principal.ErrorProvider.Clear()

                        ' Audit step: the current screen values are compared with the snapshot
                        ' taken the last time a record was shown. Example: load instalment 2 with
                        ' 50,00, edit it to 40,00 and save. Gravar calls Localizar, which lands
                        ' here again, and Grava_Vetor_Dados_Tela receives both snapshots keyed by
                        ' lbl_ID.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_PDV_PARCELAS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        ' The current snapshot becomes the baseline for the next comparison.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enters edit mode only when btn_Editar is enabled, which Controla_Botoes(4) allows only for
    ''' users with alter permission.
    ''' </summary>
    Private Sub Alterar()
        Try

            If btn_Editar.Enabled = False Then Exit Sub

            Call Controla_Botoes(3)

            If txt_VlParcela.Enabled = True Then txt_VlParcela.Focus()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Discards edits. When an instalment number is shown, the row is reloaded from the database
    ''' through Localizar. Otherwise the fields are reset and the form goes back to new mode.
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(ed_NrParcela.Text) Then
                Codigo_Pesquisado = CLng(ed_NrParcela.Text)
                Call Localizar()
            Else

                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the loaded instalment, keeps the numbers contiguous, optionally spreads its value
    ''' over the others, then refreshes the grid, the sale's instalment values and the totals before
    ''' starting a new record.
    ''' </summary>
    Private Sub Excluir()
        Try

            If btn_Excluir.Enabled = False Then Exit Sub

            ' An instalment must first be loaded by double-clicking the grid, since the number box
            ' is the only key used for the delete.
            If IsNumeric(ed_NrParcela.Text) = False Then
                MsgBox("Nenhuma Parcela Selecionada. Selecione uma Parcela com 2 cliques na Tabela!", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            Dim Matriz_Forma_Pagamento() As String = Split(frm_Principal.cmb_FormaPagamento.Text, " - ")

            ' The row is deleted only when the main form holds a numeric sale number. Otherwise
            ' the user is only asked whether to abandon the entry, and the refresh below still
            ' runs.
            If IsNumeric(frm_Principal.st_PDV.Text) Then

                If MsgBox("Confirma Exclusão Parcela Nr. : " & ed_NrParcela.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If

                Call Loading_Inicia()

                Deleta_Dados("TBL_PDV_PARCELAS",
                       "(CD_PDV = " & CLng(frm_Principal.st_PDV.Text) & ")" &
                       " AND (NR_PARCELA = " & CLng(ed_NrParcela.Text) & ")")

                ' Linha_Atual is decremented and the remaining instalments are renumbered right
                ' after the delete.
                Linha_Atual -= 1
                ' Renumbering keeps NR_PARCELA as 1..n with no gaps. Carrega_Dat_Parcelas relies
                ' on that when it selects the grid row at number minus one.
                Call Atualiza_Numero_Parcelas()

            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            ' txt_VlParcela still holds the deleted instalment's value. Passing new value 0 and
            ' instalment number 0 spreads the whole amount over every remaining instalment.
            ' Example: deleting 30,00 with three instalments left adds 10,00 to each.
            If _repositorioFinanceiro.ObterConfiguracao(Codigo_Empresa, Codigo_Filial).RecalcularParcelas Then
                RecalcularParcelas(CDbl(txt_VlParcela.Text), 0, 0)
            End If
            'Atualiza(ou grava) o Detalhamento
            Carrega_Dat_Parcelas()

            ' Called with instalment "0", previous value "0" and the True flag. Gravar instead
            ' passes the edited number, the loaded value and False.
            Call Atualiza_Valor_Parcelas(Me, frm_Principal.st_PDV.Text, "0", frm_Principal.lbl_VlTotal_Venda.Text, "0",
                                     dgv_Detalhamento, st_Status, True, Cd_Forma_Pagamento)

            'Limpa itens para começar um NOVO
            Call Carrega_Totais_Parcelas()
            ' Mode 2 also closes the edit recordset, so the next Gravar reopens it on the empty
            ' insert query.
            Call Novo(2)

            If txt_VlParcela.Enabled = True Then txt_VlParcela.Focus()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the fields, then inserts a new instalment or updates the loaded one through
    ''' TbNFEntradaParcelas. Afterwards it optionally redistributes a reduced value and reloads the
    ''' saved row so the screen, totals and history match the database. The Comando argument is not
    ''' read.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try
            If btn_Salvar.Enabled = False Then Exit Sub
            ' Queues a Tab keystroke to move focus off the field being edited before its values
            ' are read.
            SendKeys.Send("{TAB}")
            Call Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' Errors are collected on the shared ErrorProvider instead of returning at once, so
            ' value and date problems are flagged together. A due date earlier than the emission
            ' date returns immediately, without the summary message.
            If CDbl(txt_VlParcela.Text) <= 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlParcela, "Valor da Parcela deve ser Maior que Zero.")
            End If
            If Not IsDate(txt_DtVencimento.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "Data de Vencimento Inválida.")
            End If

            If IsDate(txt_DtVencimento.Text) Then
                If CDate(txt_DtVencimento.Text) < CDate(ed_DtEmissao.Text) Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Saída não pode ser Inferior a Data de Emissão.")
                    Exit Sub
                End If
            End If
            ' This also catches errors left by the fields' own Validating handlers, so any
            ' unresolved field blocks the save.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Call Loading_Inicia()
            Dim Matriz_Forma_Pagamento() As String = Split(frm_Principal.cmb_FormaPagamento.Text, " - ")

            Dim szSQL As String = ""
            Dim vlTotalParcelaDB As Decimal

            With TbNFEntradaParcelas

                ' A closed recordset is opened dynamic (2) with pessimistic locking (2) on the
                ' CD_PDV = 0 query for use with AddNew. No connection is passed here, so this
                ' relies on the ActiveConnection set in Shown.
                If .State = 0 Then
                    szSQL = "SELECT CD_PDV," &
                            "       CD_USUARIO," &
                            "       CD_USUARIOAT," &
                            "       DT_CADASTRO," &
                            "       DT_ATUALIZACAO," &
                            "       DT_VENCIMENTO," &
                            "       NR_PARCELA," &
                            "       VL_PARCELA" &
                            "  FROM DBO.TBL_PDV_PARCELAS" &
                            " WHERE (CD_PDV = 0)"

                    .Open(szSQL, , 2, 2)
                    szSQL = String.Empty
                Else

                    ' An open recordset without a loaded CD_ID is reopened on the insert query.
                    ' When lbl_ID is numeric, the recordset still holds the row Localizar read,
                    ' and the field assignments below update that row.
                    If Not IsNumeric(lbl_ID.Text) Then
                        .Close()

                        szSQL = "SELECT CD_PDV," &
                            "       CD_USUARIO," &
                            "       CD_USUARIOAT," &
                            "       DT_CADASTRO," &
                            "       DT_ATUALIZACAO," &
                            "       DT_VENCIMENTO," &
                            "       NR_PARCELA," &
                            "       VL_PARCELA" &
                            "  FROM DBO.TBL_PDV_PARCELAS" &
                            " WHERE (CD_PDV = 0)"

                        .Open(szSQL, , 2, 2)
                        szSQL = String.Empty
                    End If

                End If

                ' The If operator evaluates only the chosen branch, so the empty insert recordset
                ' is never read. Example: an instalment loaded at 100,00 and retyped as 60,00
                ' gives vlTotalParcelaDB = 100 for the redistribution below.
                vlTotalParcelaDB = If(ed_NrParcela.Text = "", CDbl(txt_VlParcela.Text), .Fields("VL_PARCELA").Value)

                'Solicita próxima ordem disponível para o PDV atual
                If Not IsNumeric(ed_NrParcela.Text) Then

                    .AddNew()

                    ed_NrParcela.Text = Busca_MaxItem("NR_PARCELA", "TBL_PDV_PARCELAS", "CD_PDV = " & CLng(frm_Principal.st_PDV.Text))

                    .Fields("NR_PARCELA").Value = ed_NrParcela.Text
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If
                ' The remaining fields are written on both insert and update. CD_USUARIOAT and
                ' DT_ATUALIZACAO record the last editor and the server time.
                .Fields("CD_PDV").Value = frm_Principal.st_PDV.Text
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("DT_VENCIMENTO").Value = txt_DtVencimento.Text
                .Fields("NR_PARCELA").Value = ed_NrParcela.Text
                .Fields("VL_PARCELA").Value = CDbl(txt_VlParcela.Text)
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                .Update()
            End With
            ' Redistribution happens only when the value went down. Example: four instalments of
            ' 25,00, and instalment 2 is changed to 19,00. The 6,00 difference is split over
            ' instalments 3 and 4, which become 28,00 each. Raising a value changes no other
            ' instalment.
            If _repositorioFinanceiro.ObterConfiguracao(Codigo_Empresa, Codigo_Filial).RecalcularParcelas Then
                If vlTotalParcelaDB > CDbl(txt_VlParcela.Text) Then
                    RecalcularParcelas(vlTotalParcelaDB, CDbl(txt_VlParcela.Text), CInt(ed_NrParcela.Text))
                End If
            End If
            ' Only existing rows, which Localizar gives a numeric CD_ID, update the stored
            ' instalment values this way.
            If IsNumeric(lbl_ID.Text) Then
                Call Atualiza_Valor_Parcelas(Me, frm_Principal.st_PDV.Text, ed_NrParcela.Text, frm_Principal.lbl_VlTotal_Venda.Text, Vl_Parcela_Localizada,
                                         dgv_Detalhamento, st_Status, False, Cd_Forma_Pagamento)
            End If

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            ' Reloading the saved number refreshes lbl_ID, the user and date labels and the audit
            ' snapshot. It also ends the loading indicator started above through
            ' Carrega_Dat_Parcelas.
            Codigo_Pesquisado = CLng(ed_NrParcela.Text)
            Call Localizar()
            Carrega_Totais_Parcelas()
            ' When X_Novo_Registro_Item is set, the New shortcut key is sent so another instalment
            ' can be typed right away.
            If X_Novo_Registro_Item = True Then SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

            st_Status.Text = "Pronto."

        Catch ex As Exception

            ' Discards a pending AddNew or any edited field values so the recordset is not left in
            ' the middle of an edit.
            TbNFEntradaParcelas.CancelUpdate()

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the sale's instalments through the repository, keeps those numbered above
    ''' numeroParcela and adds an equal share of (valorParcela - novoValorParcela) to each. Number 0
    ''' selects all of them. No instalments means no update and no division. Shares are not rounded:
    ''' 10 over 3 instalments adds 3,333... to each.
    ''' </summary>
    Private Sub RecalcularParcelas(ByVal valorParcela As Decimal, ByVal novoValorParcela As Decimal, ByVal numeroParcela As Int32)
        Dim parcelas = _repositorioPdv.BuscarParcelas(CInt(frm_Principal.st_PDV.Text)).ToList.Where(Function(x) x.NumeroParcela > numeroParcela)
        parcelas.ToList.ForEach(Sub(x) _repositorioPdv.AtualizarValorParcela(x.NumeroParcela, x.ValorParcela + (valorParcela - novoValorParcela) / parcelas.Count, frm_Principal.st_PDV.Text))
    End Sub

    ''' <summary>
    ''' Loads the instalment numbered Codigo_Pesquisado for the current sale into the fields and
    ''' returns the form to view mode. A value of 0 means nothing is selected and the method does
    ''' nothing.
    ''' </summary>
    Private Sub Localizar()
        Try

            If Codigo_Pesquisado = 0 Then Exit Sub

            'Formata os campos antes de iniciar
            Call Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()
            Call Loading_Inicia()

            'Inicia RecordSet Cabeçalho da Nota
            Dim SzSQL As String

            With TbNFEntradaParcelas

                ' The recordset is closed first because it may still hold the previously loaded
                ' row or the empty insert query.
                If .State = 1 Then .Close()

                SzSQL = "SELECT CD_PDV," &
                        "       CD_USUARIO," &
                        "       DS_LOGIN," &
                        "       CD_ID," &
                        "       CD_USUARIOAT," &
                        "       DS_LOGINAT," &
                        "       DT_CADASTRO," &
                        "       DT_ATUALIZACAO," &
                        "       DT_VENCIMENTO," &
                        "       NR_PARCELA," &
                        "       VL_PARCELA" &
                        "  FROM DBO.SEL_PDV_PARCELAS" &
                        " WHERE (NR_PARCELA = " & Codigo_Pesquisado & ")" &
                        "   AND (CD_PDV = " & CLng(frm_Principal.st_PDV.Text) & ")"

                .Open(SzSQL, , 2, 2)
                ' Setting the shared Codigo_Pesquisado back to 0 stops a later call without a new
                ' selection from reloading the same row.
                Codigo_Pesquisado = Nothing
                SzSQL = String.Empty

                'Verifica se achou algum codigo de interface padrão
                If .RecordCount <= 0 Then
                    Call Controla_Botoes(4)
                    Call Loading_Fim()

                    Exit Sub
                End If

                'Identifica os campos do sistema
                If IsNumeric(.Fields("CD_PDV").Value) Then
                    ed_PDV_Parcela.Text = .Fields("CD_PDV").Value
                End If
                If IsNumeric(.Fields("CD_ID").Value) Then
                    lbl_ID.Text = .Fields("CD_ID").Value
                End If
                If IsNumeric(.Fields("NR_PARCELA").Value) Then
                    ed_NrParcela.Text = .Fields("NR_PARCELA").Value
                End If
                If IsNumeric(.Fields("VL_PARCELA").Value) Then
                    txt_VlParcela.Text = .Fields("VL_PARCELA").Value
                End If
                If IsDate(.Fields("DT_VENCIMENTO").Value) Then
                    txt_DtVencimento.Text = .Fields("DT_VENCIMENTO").Value
                End If

                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                ' Keeps the value as loaded so Gravar can report the previous amount after an
                ' edit.
                Vl_Parcela_Localizada = txt_VlParcela.Text

                st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                '--Pesquisa conteúdo de relacionamento
                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then
                    lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                End If
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then
                    lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                End If

            End With

            Call Carrega_Totais_Parcelas()

            Call Controla_Botoes(4)

            '--concluído :-)
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new instalment entry. Mode 0 is a user request: it stops when btn_Novo is disabled,
    ''' and offers to save first when btn_Editar is disabled, that is, while a record is being typed
    ''' or edited. Mode 2 closes the edit recordset after deletions. Every mode ends in
    ''' Controla_Botoes(1).
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            If Comando = 0 Then

                If btn_Novo.Enabled = False Then Exit Sub
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If

            End If
            If Comando = 2 Then

                'Fecha RecordSet Cabeçalho da Nota
                With TbNFEntradaParcelas
                    If .State = 1 Then
                        .Close()
                    End If
                End With
            End If

            Call Type_Cast(Me)
            Call Formata_Campos()
            Call Controla_Botoes(1)

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the client, the login date as emission date, the payment method and the sale total
    ''' from the main form. The combo text must contain " - ", because both halves of the split are
    ''' read. Text without it raises an index error that Trata_Erros reports.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try

            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            Dim Matriz_Forma_Pagamento() As String = Split(frm_Principal.cmb_FormaPagamento.Text, " - ")

            'Carrega dados do Cliente
            ed_Cliente.Text = frm_Principal.txt_Cliente.Text
            lab_Cliente.Text = frm_Principal.lbl_Cliente.Text

            'Carrega dados da NFe
            ed_DtEmissao.Text = Dt_Servidor_Login
            ed_FrPagto.Text = Matriz_Forma_Pagamento(0)
            lab_FrPagto.Text = Matriz_Forma_Pagamento(1)

            '--Dados para NFe
            ed_VlLancamento.Text = frm_Principal.lbl_VlTotal_Venda.Text

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the sum of the sale's instalments and reloads the grid. The sum query is built only on
    ''' the first call, with the sale number of that moment. Later calls just requery it, and ISNULL
    ''' makes the sum 0 when the sale has no instalments.
    ''' </summary>
    Private Sub Carrega_Totais_Parcelas()
        Try

            'Pesquisa Totais de Produtos e Atualiza na Tela
            st_Status.Text = "Aguarde... Atualizando Totais do Cupom Fiscal."
            Application.DoEvents()

            Dim SzSQL As String
            If TbNFEntrada_Total.Source = "" Then
                With TbNFEntrada_Total

                    If .State = 1 Then .Close()

                    SzSQL = "SELECT ISNULL(SUM(VL_PARCELA),0) AS VL_TOTAL" &
                            "  FROM DBO.TBL_PDV_PARCELAS" &
                            " WHERE (CD_PDV = " & CLng(frm_Principal.st_PDV.Text) & ")"

                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, TbNFEntrada_Total, SzSQL)
                    SzSQL = String.Empty

                End With
            End If

            With TbNFEntrada_Total

                .Requery()
                ed_VlTotal.Text = .Fields("VL_TOTAL").Value

            End With

            'Carrega listagem de Parcelas
            Call Carrega_Dat_Parcelas()
            Call Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the sale's instalments in number order into a new DataSet through an OleDb adapter
    ''' built from CnBanco's connection string. It binds the grid and navigation bar to a fresh
    ''' BindingSource on every call, then selects the row of the current instalment. Example: number
    ''' 3 with five rows selects index 2, while number 7 with five rows selects the last row.
    ''' </summary>
    Private Sub Carrega_Dat_Parcelas()
        Try

            Dim SzSQL As String
            Dim Ds As New DataSet
            Dim dbCommand As New BindingSource

            SzSQL = "SELECT CD_PDV," &
                    "       NR_PARCELA," &
                    "       DT_VENCIMENTO," &
                    "       VL_PARCELA," &
                    "       DT_CADASTRO," &
                    "       DT_ATUALIZACAO," &
                    "       DS_LOGIN," &
                    "       DS_LOGINAT" &
                    "  FROM DBO.SEL_PDV_PARCELAS" &
                    " WHERE (CD_PDV = " & CLng(frm_Principal.st_PDV.Text) & ")" &
                    " ORDER BY NR_PARCELA"

            st_Status.Text = "Aguarde... Pesquisando Parcelas."
            Application.DoEvents()
            Call Loading_Inicia()

            'Carrega listagem de produtos
            Dim da = New OleDb.OleDbDataAdapter(SzSQL, CnBanco.ConnectionString)
            da.Fill(Ds, "SEL_PDV_PARCELAS")

            'Fornece o item a lista suspensa
            dbCommand.DataSource = Ds
            dbCommand.DataMember = Ds.Tables("SEL_PDV_PARCELAS").TableName

            Nav_Bar.BindingSource = dbCommand
            dgv_Detalhamento.DataSource = dbCommand

            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                If dgv_Detalhamento.RowCount > 0 Then
                    Call dgv_Detalhamento.ClearSelection()

                    If IsNumeric(ed_NrParcela.Text) Then
                        If ed_NrParcela.Text > dgv_Detalhamento.RowCount Then
                            dgv_Detalhamento.Rows(dgv_Detalhamento.RowCount - 1).Selected = True
                        Else
                            dgv_Detalhamento.Rows(ed_NrParcela.Text - 1).Selected = True
                        End If
                    End If
                End If

                ' Loading_Fim runs on both the empty and non-empty paths, which is how Localizar
                ' and Gravar get their loading indicator closed.
                dgv_Detalhamento.Focus()
            End If
            Call Loading_Fim()

            SzSQL = String.Empty
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces non-numeric text with 0 and formats both amounts with the "Standard" format: two
    ''' decimals with thousands grouping in the current culture. This guarantees that the CDbl calls
    ''' in Gravar and the Validating handler receive a number.
    ''' </summary>
    Private Sub Formata_Campos()
        Try

            'Formata campos da NFe
            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            If Not IsNumeric(ed_VlTotal.Text) Then ed_VlTotal.Text = 0
            If Not IsNumeric(txt_VlParcela.Text) Then txt_VlParcela.Text = 0

            '--valores monetários
            txt_VlParcela.Text = Format(txt_VlParcela.Text, "Standard")
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Centers the first two grid headers and right-aligns the third. With AutoGenerateColumns off,
    ''' the grid does not add a column for every field of the bound table, so only its defined
    ''' columns appear.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Detalhamento.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.AutoGenerateColumns = False

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the sale's instalment numbers as 1..n in their current order. Example: after
    ''' deleting 2 from 1,2,3,4, the rows 1,3,4 become 1,2,3. Ascending order keeps each new number
    ''' at or below the old one and above every number already assigned, so each UPDATE's filter
    ''' matches only the intended row.
    ''' </summary>
    Private Sub Atualiza_Numero_Parcelas()
        Try

            Dim Tb_Nr_Parcelas As New ADODB.Recordset
            Dim szSQL As String

            With Tb_Nr_Parcelas
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClientBatch

                szSQL = "SELECT * FROM DBO.TBL_PDV_PARCELAS " &
                        " WHERE (CD_PDV = " & CLng(frm_Principal.st_PDV.Text) & ")" &
                        " ORDER BY NR_PARCELA"

                ' The client-side recordset keeps the numbers as first read, so the loop still
                ' finds each old number after earlier updates have changed the table.
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Tb_Nr_Parcelas, szSQL)
                szSQL = String.Empty

                If .RecordCount > 0 Then

                    Dim Contador_Parcela As Integer = 1

                    .MoveFirst()
                    Do While Not .EOF
                        CnBanco.Execute("UPDATE DBO.TBL_PDV_PARCELAS SET NR_PARCELA = " & Contador_Parcela &
                                        " WHERE (CD_PDV = " & CLng(frm_Principal.st_PDV.Text) & ")" &
                                        " AND (NR_PARCELA = " & .Fields("NR_PARCELA").Value & ")")

                        Contador_Parcela += 1
                        .MoveNext()
                    Loop

                End If

                .Close()

            End With
            Tb_Nr_Parcelas = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes each recordset that is still open (State 1) before releasing it, then hands the form
    ''' to Libera_Form.
    ''' </summary>
    Private Sub frm_Financeiro_Forma_Pagamento_Parcelas_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            If TbNFEntradaParcelas.State = 1 Then TbNFEntradaParcelas.Close()
            TbNFEntradaParcelas = Nothing
            If TbNFEntrada_Total.State = 1 Then TbNFEntrada_Total.Close()
            TbNFEntrada_Total = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            'ésta procedure serve para liberar da memória o formulário em questão
            Call Libera_Form(Me)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Single dispatcher for every action. The toolbar buttons send these same keys, so clicks and
    ''' shortcuts take one path. Each action is taken only when Shift is not held. The print key has
    ''' no action here beyond leaving the event unhandled.
    ''' </summary>
    Private Sub frm_Financeiro_Forma_Pagamento_Parcelas_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                Call Novo(0)
                If txt_VlParcela.Enabled = True Then txt_VlParcela.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = False Then
                e.Handled = False
                Call Gravar(0)
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = False Then
                e.Handled = False
            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then
                e.Handled = False
                Call Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Call Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                ' Focus moves to the value box before Cancelar runs.
                If txt_VlParcela.Enabled = True Then txt_VlParcela.Focus()
                Call Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_PDV_PARCELAS", "SEL_PDV_PARCELAS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Financeiro_Forma_Pagamento_Parcelas_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Startup order matters. Permissions come first because Novo(0) reaches Controla_Botoes, which
    ''' reads TbPermissoes. The recordsets get their connection and cursor location before Gravar
    ''' and Localizar open them without one. Alinha_Header comes before any data is bound.
    ''' </summary>
    Private Sub frm_Financeiro_Forma_Pagamento_Parcelas_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

            Call Get_Permissao_User()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)

            Call Cria_TxtFoco(Me)

            'Inicia conexões sem dados para poder trabalhar nas Views e alterar os arquivos de dados.
            With TbNFEntradaParcelas
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClientBatch
            End With

            With TbNFEntrada_Total
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClientBatch
            End With

            Call Novo(0)
            Call Alinha_Header()

            ' When frm_Nome is "CHAMOU_CADASTRO" and a positive Codigo_Pesquisado was set by the
            ' caller, the form opens directly on that instalment instead of the blank header.
            Select Case frm_Nome
                'Esta rotina é executada quando, na gestão das Condições de Pagamento do PDV é aberto este formulário para informar dados do Cartão de crédito.
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Call Localizar()
                    Else
                        Call Carrega_Dados_Cabecalho()
                        Call Carrega_Totais_Parcelas()
                    End If
                    'Caso contrário, serão carregados os dados cadastrais.
                Case Else
                    Call Carrega_Dados_Cabecalho()
                    Call Carrega_Totais_Parcelas()
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The repositories are built here, before Shown, so they already exist by the time Gravar or
    ''' Excluir may need them.
    ''' </summary>
    Private Sub frm_Financeiro_Forma_Pagamento_Parcelas_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            _repositorioPdv = New PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
            _repositorioFinanceiro = New FinanceiroRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Publishes the schedule state to the main form before deciding whether to close. With rows
    ''' present, the payment combo is locked and st_Parcelas_PDV is set to "1". Otherwise the combo
    ''' is freed and the flag cleared. These updates happen even when closing is then cancelled.
    ''' </summary>
    Private Sub frm_Financeiro_Forma_Pagamento_Parcelas_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If dgv_Detalhamento.RowCount <= 0 Then
                frm_Principal.cmb_FormaPagamento.Enabled = True
                frm_Principal.st_Parcelas_PDV.Text = ""
            Else
                frm_Principal.cmb_FormaPagamento.Enabled = False
                frm_Principal.st_Parcelas_PDV.Text = "1"
            End If

            'Verifica se soma parcelas esta correto com soma da nota.
            If CDbl(ed_VlTotal.Text) > 0 Then

                If Verifica_Parcelas(ed_FrPagto.Text) Then

                    If CDbl(ed_VlTotal.Text) <> CDbl(frm_Principal.lbl_VlTotal_Venda.Text) Then

                        MsgBox("Valor da Parcelas não Confere com Total da Compra.",
                           MsgBoxStyle.Critical, My.Application.Info.Title)

                        st_Status.Text = "Pronto."
                        Application.DoEvents()
                        e.Cancel = True
                        Exit Sub

                    End If

                End If

            End If

            ' The save prompt applies only to users with alter permission. A disabled btn_Editar
            ' means a record is being typed or edited.
            If TbPermissoes.Fields("X_Alterar").Value = True Then

                If btn_Editar.Enabled = False Then

                    Select Case MsgBox(Me.Text & " não salvo." & vbCr &
                    "Salvar Registro?", MsgBoxStyle.Question +
                    MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3,
                    My.Application.Info.Title)
                        ' Cancel keeps the form open. Yes saves first. No discards the edit,
                        ' clearing the error marks, and disposes the form when the MDI parent is
                        ' closing.
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            Call Gravar(0)

                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                MyBase.Dispose()
                            End If
                    End Select

                End If
                ' Any error mark still set, for example from a failed save, cancels the close.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Each button sends the key that Busca_Descricao_Tecla names for its shortcut code, so the
    ''' work happens in the form's KeyDown handler.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' KeyDown has no branch for Cd_Ajuda, so this key does nothing in this form.
    ''' </summary>
    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

#Region "FUNÇÃO DO CAMPO VALOR PARCELA"

    ''' <summary>
    ''' ComFocus receives the box, its hint text and 0 when the value field gains focus.
    ''' </summary>
    Private Sub txt_VlParcela_GotFocus(sender As Object, e As EventArgs) Handles txt_VlParcela.GotFocus
        Try
            Call ComFocus(txt_VlParcela, "Informa a Quantidade.", 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlParcela_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlParcela.KeyPress
        ' Each typed character is replaced by the one NumerosD returns for it and the box's
        ' current text. The focused control at this point is the value box.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_VlParcela_LostFocus(sender As Object, e As EventArgs) Handles txt_VlParcela.LostFocus
        Try
            Call SemFocus(txt_VlParcela, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Skipped while the box still holds txt_DescCampo. Otherwise the value is normalized, and the
    ''' error mark is cleared once it is positive. A zero value is not flagged here, only later by
    ''' Gravar.
    ''' </summary>
    Private Sub txt_VlParcela_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlParcela.Validating
        Try
            If txt_VlParcela.Text = txt_DescCampo Then Exit Sub
            Call Formata_Campos()
            If CDbl(txt_VlParcela.Text) > 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlParcela, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
#End Region
#Region "CAMPO DATA DE VENCIMENTO"
    Private Sub txt_DtVencimento_GotFocus(sender As Object, e As EventArgs) Handles txt_DtVencimento.GotFocus
        Call ComFocus(txt_DtVencimento, "Data de Vencimento da Parcela.", 0)
    End Sub

    Private Sub txt_DtVencimento_LostFocus(sender As Object, e As EventArgs) Handles txt_DtVencimento.LostFocus
        Call SemFocus(txt_DtVencimento, 1)
    End Sub

    ''' <summary>
    ''' Enter on the due date offers to save. This happens when the box is blank or Format_Data
    ''' accepts the text, but not when the date falls before the emission date. Example: emission
    ''' 10/03 and due 05/03 flags the field without a prompt. A blank date still reaches Gravar,
    ''' which flags it as invalid.
    ''' </summary>
    Private Sub txt_DtVencimento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_DtVencimento.KeyDown
        If e.KeyCode = Keys.Enter Then

            If Trim(txt_DtVencimento.Text) = "" OrElse Format_Data(txt_DtVencimento, txt_DtVencimento.Text) Then

                If IsDate(txt_DtVencimento.Text) Then
                    If CDate(txt_DtVencimento.Text) < CDate(ed_DtEmissao.Text) Then

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Saída não pode ser Inferior a Data de Emissão.")

                        Exit Sub
                    End If
                End If

                If MsgBox("Confirma Gravar Parcela?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    Call Gravar(0)
                End If
            End If
        End If
    End Sub

    Private Sub txt_DtVencimento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtVencimento.KeyPress
        ' Every typed character passes through Numeros before it reaches the box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' An empty date is flagged but focus may still leave. Text that Format_Data rejects sets
    ''' e.Cancel, which keeps focus in the box. Whitespace-only text passes here unflagged and is
    ''' caught by the IsDate check in Gravar.
    ''' </summary>
    Private Sub txt_DtVencimento_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtVencimento.Validating
        Try

            If txt_DtVencimento.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento é Obrigatório.")
                Exit Sub
            End If

            If Trim(txt_DtVencimento.Text) <> "" AndAlso Not CBool(Format_Data(txt_DtVencimento, txt_DtVencimento.Text)) Then
                e.Cancel = True
                Exit Sub
            End If

            If IsDate(txt_DtVencimento.Text) Then

                '--Verifica se alguma data informada pelo usuário é inferior a Data de Emissão.
                If CDate(txt_DtVencimento.Text) < CDate(ed_DtEmissao.Text) Then

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Saída não pode ser Inferior a Data de Emissão.")
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Builds the whole schedule from the payment method's day table and only runs while the grid
    ''' is empty. Each TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS row gives an instalment number (CD_ITEM)
    ''' and a day offset from the emission date (NR_DIAS). The sale total is split either equally or
    ''' as an entry percentage followed by equal parts.
    ''' </summary>
    Private Sub btn_GerarParcelas_Click(sender As Object, e As EventArgs) Handles btn_GerarParcelas.Click
        Try
            If dgv_Detalhamento.RowCount > 0 Then Exit Sub

            Dim Matriz_Forma_Pagamento() As String = Split(frm_Principal.cmb_FormaPagamento.Text, " - ")

            Dim Valor_Venda As Double = CDbl(frm_Principal.lbl_VlTotal_Venda.Text)
            Dim Valor_Entrada As Double = 0
            Dim Percentual As String
            Dim Valor_Parcela As Double
            Dim Valor_Ajuste_Parcela As Double
            Dim Forma_Entrada As String
            Dim SzSql_2 As String

            '--Verifica se Primeiro pagamento é no ato(Entrada)
            Percentual = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, "X_ENTRADA_PERCENTUAL",
                                            "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                            "CD_FORMA_PAGAMENTO = " & CLng(Matriz_Forma_Pagamento(0)), "", "", False)

            ' A zero total would produce zero instalments, so generation stops here, after the
            ' percentage flag is read.
            If Valor_Venda = 0 Then
                MsgBox("Valor Total Igual a Zero.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Verificando Método Títulos Vencidos Fim Semana."
            Application.DoEvents()
            'Solicita se o controle de transferncia de dias para proxima segunda feira quando o títlulo vence em um final de sema está ativo
            Forma_Entrada = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, "NR_METODO_TITULOS_VENCIDO_FIM_SEMANA",
                                               "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                               "CD_FORMA_PAGAMENTO = " & CLng(Matriz_Forma_Pagamento(0)), "", "", False)

            ' A non-numeric weekend method falls back to "0" before it is passed to
            ' Calcula_Vencimento_Titulo_Fim_Semana.
            If Not IsNumeric(Forma_Entrada) Then Forma_Entrada = "0"

            st_Status.Text = "Aguarde... Gerando Parcelas."
            Application.DoEvents()

            Dim TB_PagtoDias As New ADODB.Recordset

            With TB_PagtoDias
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClientBatch

                SzSql_2 = "SELECT CD_ITEM, NR_DIAS" &
                          "  FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS" &
                          " WHERE (CD_FORMA_PAGAMENTO = " & CLng(Matriz_Forma_Pagamento(0)) & ")"

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, TB_PagtoDias, SzSql_2)
                SzSql_2 = String.Empty

                If .RecordCount > 0 Then

                    If CBool(Percentual) = True Then
                        ' Cancelling the box returns an empty string, which is not numeric, so
                        ' the schedule is closed and the routine ends before any insert.
                        Dim Texto_Entrada As String = InputBox("Digite o Percentual de Entrada : ", "Percentual de Entrada: ",, -1, -1)
                        If Not IsNumeric(Texto_Entrada) Then
                            MsgBox("Percentual de Entrada Inválido!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            .Close()
                            Exit Sub
                        End If
                        Valor_Entrada = CDbl(Texto_Entrada)

                        Valor_Entrada = CDbl(Format(Valor_Entrada, "Standard"))

                        ' The entry amount is the typed percentage of the sale, rounded to two
                        ' decimals. Example: sale 1000,00 at 30% gives 300,00, written as the
                        ' instalment read before CD_ITEM 2.
                        Valor_Parcela = Valor_Venda * (CDbl(Format(Valor_Entrada, "Standard")) / 100)

                        Valor_Parcela = CDbl(Format(Valor_Parcela, "Standard"))

                    Else

                        If Valor_Venda > 0 Then

                            ' Equal split truncated to cents, with the rounding remainder kept
                            ' apart. Example: 100,00 over three rows gives 33,33 each and
                            ' Valor_Ajuste_Parcela = 0,01.
                            Valor_Parcela = Funcoes.Truncate(Valor_Venda / TB_PagtoDias.RecordCount, 2)

                            Valor_Parcela = CDbl(Microsoft.VisualBasic.Left(Valor_Parcela, InStr(1,
                                                                                Format(Valor_Parcela, "Standard"), ",") + 2))

                            Valor_Ajuste_Parcela = CDbl(Format(Valor_Venda - (Valor_Parcela * TB_PagtoDias.RecordCount), "0.00"))

                        End If

                    End If

                    Dim Valor_Ajuste_Atual As Double
                    If Valor_Parcela > 0 Then
                        ' The X_GERAR_DIFERENCA_PRIMEIRA_PARCELA flag is read once and passed on
                        ' with each row's CD_ITEM to CalcularValorAjusteParcela.
                        Dim ajustaPrimeiraParcela = Funcoes.RetornarValorConsulta(Of Boolean)($"SELECT X_GERAR_DIFERENCA_PRIMEIRA_PARCELA FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = {CLng(Matriz_Forma_Pagamento(0))}", False, False)
                        Do While Not .EOF
                            If CBool(Percentual) = True Then

                                ' When CD_ITEM 2 is reached, the entry is removed from the sale
                                ' total and the rest is split over the remaining rows. Example:
                                ' 1000,00 with a 300,00 entry and four rows leaves 700,00, split
                                ' as 233,33 with an adjustment of 0,01, so item 2 gets 233,34 and
                                ' items 3 and 4 get 233,33. The query has no ORDER BY, so this
                                ' assumes the entry row is read before CD_ITEM 2.
                                If .Fields("CD_ITEM").Value = 2 Then
                                    If Valor_Venda > 0 Then

                                        Valor_Venda -= Valor_Parcela
                                        Valor_Parcela = Funcoes.Truncate(Valor_Venda / (TB_PagtoDias.RecordCount - 1), 2)

                                        Valor_Parcela = CDbl(Microsoft.VisualBasic.Left(Valor_Parcela, InStr(1,
                                                                    Format(Valor_Parcela, "Standard"), ",") + 2))

                                    End If

                                    Valor_Ajuste_Atual = CDbl(Format(Valor_Venda - (Valor_Parcela * (TB_PagtoDias.RecordCount - 1)), "0.00"))

                                Else
                                    Valor_Ajuste_Atual = 0
                                End If
                            Else
                                ' In the equal split, the value returned for this row's number is
                                ' added to its amount, which places the cent remainder on one
                                ' instalment.
                                Valor_Ajuste_Atual = CalcularValorAjusteParcela(Valor_Ajuste_Parcela, .Fields("CD_ITEM").Value, ajustaPrimeiraParcela)
                            End If

                            ' The due date is the emission date plus the row's NR_DIAS. It then
                            ' goes to Calcula_Vencimento_Titulo_Fim_Semana with the weekend method
                            ' before being written.
                            Dim Vencimento As String = CDate(ed_DtEmissao.Text).AddDays(.Fields("Nr_Dias").Value)

                            'Ajusta Fim de Semana
                            Call Calcula_Vencimento_Titulo_Fim_Semana(Me, Forma_Entrada, ed_FrPagto.Text, Vencimento)

                            ' NR_PARCELA is taken from CD_ITEM. The server time and due date are
                            ' sent as year/month/day text for CONVERT. Any comma in the amount is
                            ' replaced by a dot, so the SQL text always uses a decimal point.
                            CnBanco.Execute("INSERT INTO TBL_PDV_PARCELAS (CD_PDV, " &
                                                                   "           CD_USUARIO, " &
                                                                   "           CD_USUARIOAT, " &
                                                                   "           NR_PARCELA, " &
                                                                   "           DT_ATUALIZACAO, " &
                                                                   "           DT_VENCIMENTO, " &
                                                                   "           VL_PARCELA) VALUES " &
                                                                   "  (" & CLng(frm_Principal.st_PDV.Text) & ", " & Codigo_Usuario & ", " &
                                                                   Codigo_Usuario & ", " & .Fields("Cd_Item").Value & ", " &
                                       "CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), " &
                                       "CONVERT(DATETIME, '" & Format(CDate(Vencimento), "yyyy/MM/dd") & "',102), " &
                                       Replace((Valor_Parcela + Valor_Ajuste_Atual), ",", ".") & ")")

                            .MoveNext()
                        Loop
                    Else
                        MsgBox("Documento sem Valor Financeiro.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    End If

                    ' The working amounts are reset to 0 once the day rows have been processed.
                    Valor_Parcela = 0
                    Valor_Ajuste_Parcela = 0
                    Valor_Ajuste_Atual = 0
                End If

                ' Totals and grid are reloaded even when nothing was inserted, so the screen
                ' always reflects the table.
                Call Carrega_Totais_Parcelas()

                .Close()
            End With
            TB_PagtoDias = Nothing

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the double-clicked row through the shared Codigo_Pesquisado. This is the only way an
    ''' existing instalment is selected for editing or deletion.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try

            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub

            Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("NR_PARCELA").Value
            Linha_Atual = dgv_Detalhamento.CurrentRow.Index
            Call Localizar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
        ' Without a numeric sale number the button does nothing. Otherwise frm_Nome is set to this
        ' form's Name.
        If IsNumeric(frm_Principal.st_PDV.Text) = False Then Exit Sub
        frm_Nome = Me.Name
    End Sub

    ''' <summary>
    ''' Deletes every instalment of the sale. Alterar is called first to enter edit mode: btn_Editar
    ''' stays enabled only when Alterar ran but Controla_Botoes(3) found no alter permission, and
    ''' then the routine stops. When the form was already in edit or new mode, the button is
    ''' disabled and the routine continues.
    ''' </summary>
    Private Sub btn_Excluir_Multiplo_Click(sender As Object, e As EventArgs) Handles btn_Excluir_Multiplo.Click
        Try

            Call Alterar()
            If btn_Editar.Enabled = True Then Exit Sub
            ' Deleting every instalment also requires the delete permission.
            If TbPermissoes.Fields("X_EXCLUIR").Value = False Then Exit Sub

            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub

            If MsgBox("Confirma Exclusão de Todas as Parcelas?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' Numbers are read from the grid rows, which are not rebound until the loop ends. No
            ' renumbering is needed because no instalment remains afterwards.
            For i As Integer = 0 To (dgv_Detalhamento.RowCount - 1)
                st_Status.Text = "Aguarde... Excluíndo Dados."
                Application.DoEvents()

                Deleta_Dados("TBL_PDV_PARCELAS",
                            "(CD_PDV = " & CLng(frm_Principal.st_PDV.Text) & ")" &
                            " AND (NR_PARCELA = " & dgv_Detalhamento.Rows(i).Cells("NR_PARCELA").Value & ")")

            Next

            MsgBox("EXCLUSÃO DOS DADOS EFETUADA COM SUCESSO!",
                     MsgBoxStyle.Information, My.Application.Info.Title)

            'Limpa itens para começar um NOVO
            Call Carrega_Totais_Parcelas()
            Call Novo(2)

            If txt_VlParcela.Enabled = True Then txt_VlParcela.Focus()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
End Class
