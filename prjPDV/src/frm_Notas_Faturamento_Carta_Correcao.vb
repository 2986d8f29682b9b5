' Maintains the electronic correction letters (CC-e) of the one billing entry open in
' frm_Notas_Faturamento. It lists them in a grid, and lets the user add, edit, delete and print
' them, sign and transmit one, and build a distribution XML for email once it is authorized. Most
' toolbar buttons only send their shortcut key through SendKeys, so those actions all run through
' the form's KeyDown handler, which calls Novo, Gravar, Relatorio, Alterar, Excluir or Cancelar.
' TbPre_VendaItens holds the row being edited, TbPermissoes holds the flags that drive
' Controla_Botoes, and the shared Codigo_Pesquisado carries an item number into Localizar, which
' clears it. A disabled btn_Editar marks the screen as being in insert or edit mode, and several
' methods use that to offer saving first.
Imports System.Data.OleDb

Public Class frm_Notas_Faturamento_Carta_Correcao
    ''' <summary>
    ''' Shared ADO recordset for the current correction row. Localizar leaves it open on the view
    ''' row, and Gravar reuses it if it is open, or opens an empty table selection when it is
    ''' closed.
    ''' </summary>
    Dim TbPre_VendaItens As New ADODB.Recordset
    Dim TbPre_Venda_Total As New ADODB.Recordset
    ''' <summary>
    ''' Permission flags X_INCLUIR, X_EXCLUIR and X_ALTERAR for this form and user, filled in Load
    ''' before anything reads them.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset
    ''' <summary>
    ''' Grid row index to reselect after reloading. The double-click handler sets it and Excluir
    ''' decrements it; a value of 0 or less leaves the grid's default selection alone.
    ''' </summary>
    Dim Linha_Atual As Integer
    Dim Numero_Casas_Decimais_Quantidade, Numero_Casas_Decimais_Vl_Unitario As Integer
    Dim X_Unidade_Inteira, X_Altera_Valor_Pre_Venda As Boolean
    Dim X_Preco_Venda_Custo_Medio, X_Produto_Promocao As Boolean
    Dim Ds_Mensagem_Promocao As String
    Dim Ds_Pesquisa As New Data.DataSet
    Dim Bs_Pesquisa As New BindingSource
    ''' <summary>
    ''' Screen snapshots compared by Controla_Botoes(4). A length of 1, as produced by ReDim (0),
    ''' means no loaded record has been captured yet.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

    ''' <summary>
    ''' Reads the permission view for this form name and the logged user, then appends " - SOMENTE
    ''' LEITURA" to the caption when include, delete and alter are all false. No Return statement is
    ''' reached, so the Byte result stays 0.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        Try
            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()
            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseServer
                Dim Ds_Sql As String
                Ds_Sql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS " &
                            "WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, Ds_Sql)
                Ds_Sql = String.Empty
                ' The flags are read from the recordset's current row, so the first matching
                ' permission row decides the read-only suffix.
                If ((TbPermissoes!X_INCLUIR = False) And (TbPermissoes!X_EXCLUIR = False) And (TbPermissoes!X_ALTERAR = False)) Then
                    Text = Text & " - SOMENTE LEITURA"
                End If
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Icons are taken by position from the main form's shared image list, so reordering img_Menus
    ''' changes which picture each button shows.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(2)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
            btn_Transmitir.Image = frm_Principal.img_Menus.Images(24)
            btn_Email.Image = frm_Principal.img_Menus.Images(153)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Sets field and button state for a mode: 1 is a new record, 3 is editing a loaded one and 4
    ''' is viewing after a search. With no include, delete or alter permission, the mode is ignored
    ''' and the form stays read-only.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()
            If ((TbPermissoes!X_INCLUIR = False) And (TbPermissoes!X_EXCLUIR = False) And (TbPermissoes!X_ALTERAR = False)) Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                ' A Comando value outside 1, 3 and 4 changes nothing except the status text.
                Select Case Comando
                    Case 1 'ADD
                        If TbPermissoes!X_INCLUIR = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If
                        ' Resetting both snapshots to length 1 keeps the next mode 4 call from
                        ' diffing the new record against the previously viewed one.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)
                        X_Produto_Promocao = False
                        Ds_Mensagem_Promocao = ""
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        ed_Status_CCE.Text = ""
                        ed_NrProtocoloCCE.Text = ""
                        If txt_DtEmissao.Enabled = True Then
                            txt_DtEmissao.Focus()
                        End If
                        ' The emission time is taken from the server and not the local clock.
                        ' Carrega_Dados_Cabecalho then refills the header from the parent invoice
                        ' form.
                        txt_Hora_Emissao.Text = Busca_DataHora_Servidor(3)
                        Formata_Campos()
                        Carrega_Dados_Cabecalho()
                        frm_Principal.ErrorProvider.Clear()
                    ' When alter permission is missing, nothing is enabled here, so the screen
                    ' stays as it was.
                    Case 3 'ALTERAR
                        If TbPermissoes!X_ALTERAR = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            If TbPermissoes!X_EXCLUIR = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If
                            btn_Cancelar.Enabled = True
                        End If
                    Case 4 'LOCALIZAR
                        Call Habilita_Campo(2, Me)
                        If TbPermissoes!X_INCLUIR = True Then
                            btn_Novo.Enabled = True
                        Else
                            btn_Novo.Enabled = False
                        End If
                        btn_Salvar.Enabled = False
                        If TbPermissoes!X_ALTERAR = True Then
                            btn_Editar.Enabled = True
                        Else
                            btn_Editar.Enabled = False
                        End If
                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False
                        frm_Principal.ErrorProvider.Clear()
                        ' The snapshot taken after each load is compared with the previous one, so
                        ' a change history is only written when two consecutive loaded records
                        ' were shown. For example, loading item 1 and then item 2 passes both
                        ' arrays to Grava_Vetor_Dados_Tela under the current lbl_ID.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Saves first if needed, reloads the highest item in the grid and requires its status to start
    ''' with "135" before opening the print settings form. It then sets Ds_Formula_Relatorio to
    ''' filter the report on that entry and item.
    ''' </summary>
    Private Sub Relatorio()
        Try
            ' An unsaved record is saved first. If lbl_ID is still not numeric afterwards, the
            ' save failed validation and printing stops.
            If Not IsNumeric(lbl_ID.Text) Then
                Call Gravar(0)
                If Not IsNumeric(lbl_ID.Text) Then
                    Exit Sub
                End If
            Else
                ' Btn_Editar being disabled with alter permission means the record is being
                ' edited, so the user is offered a save.
                If TbPermissoes!X_ALTERAR = True AndAlso btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If
            st_Status.Text = "Aguarde... Buscando Último Item Carta Correção."
            Application.DoEvents()
            ' The item to print is the largest CD_ITEM in the grid's DataTable, not necessarily
            ' the one on screen. With items 1, 2 and 3 loaded, item 3 is reloaded and checked.
            Codigo_Pesquisado = Ds_Pesquisa.Tables("SEL_NOTAS_FATURAMENTO_CARTA_CORRECAO").Compute("MAX(CD_ITEM)", "")
            Call Localizar()
            ' The first three characters of the status field hold the return code that Localizar
            ' writes before " : ". The transmit handler's message treats "135" as authorized.
            If Mid(ed_Status_CCE.Text, 1, 3) <> "135" Then
                MsgBox("Status da Carta de Correção não Permite Impressão!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If
            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' CLng throws if the entry or item field is not numeric. The exception goes to
            ' Trata_Erros and no formula is set.
            Ds_Formula_Relatorio = "{SEL_NOTAS_FATURAMENTO_CARTA_CORRECAO.CD_LANCAMENTO} = " & CLng(ed_Lancamento.Text) & " AND {SEL_NOTAS_FATURAMENTO_CARTA_CORRECAO.CD_ITEM} = " & CLng(ed_Item.Text)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Puts a loaded correction into edit mode (Controla_Botoes 3) unless it already has a
    ''' transmission protocol number.
    ''' </summary>
    Private Sub Alterar()
        Try
            If ed_NrProtocoloCCE.Text <> "" Then
                MsgBox("Carta de Correção Eletrônica já possui Protocolo de Envio!" & vbCrLf &
                       "Impossível Alterar CC-e.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If
            ' btn_Editar is only enabled in mode 4 with alter permission, so this also blocks
            ' editing while already in insert or edit mode.
            If btn_Editar.Enabled = False Then Exit Sub ' Z4 permitiu alterar e não está pesmissionado
            Call Controla_Botoes(3)
            If txt_DtEmissao.Enabled = True Then
                txt_DtEmissao.Focus()
            End If
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Discards edits. A saved record is reloaded from the database by its item number, and an
    ''' unsaved one is cleared back to a fresh insert.
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(lbl_ID.Text) Then
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the loaded correction, or abandons an unsaved one after confirmation, and then
    ''' leaves the form on a blank new record.
    ''' </summary>
    Private Sub Excluir()
        Try
            If btn_Excluir.Enabled = False Then Exit Sub
            st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()
            If IsNumeric(lbl_ID.Text) Then
                If MsgBox("Confirma Exclusão do Item de Entrada : " & txt_Motivo_VlUnitario.Text & "?",
                        MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
                Call Loading_Inicia()
                ' Rows are identified by entry plus item number. Atualiza_Item then closes the gap
                ' so the remaining items stay numbered from 1.
                Call Deleta_Dados("TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO", "(CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM = " & CLng(ed_Item.Text) & ")")
                ' Moves the remembered grid row up one so that Carrega_Grid_Itens reselects the
                ' row above the deleted one. For example, deleting the row at index 2 selects
                ' index 1.
                Linha_Atual -= 1
                Atualiza_Item()
                Carrega_Grid_Itens()
            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            ' Mode 2 closes the shared recordset, so the next Gravar opens a fresh empty selection
            ' instead of writing into the deleted row.
            Call Novo(2)
            If txt_DtEmissao.Enabled = True Then
                txt_DtEmissao.Focus()
            End If
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Validates required fields and writes the form to TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO
    ''' through the shared recordset, then reloads the saved item through Localizar. It exits
    ''' silently when saving is not enabled.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try
            If btn_Salvar.Enabled = False Then Exit Sub
            SendKeys.Send("{TAB}") 'sair de campo com bug
            Call Formata_Campos()
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()
            ' Each failed check only marks its field. The save is stopped below by
            ' Verifica_ErrorProvider, so all missing fields are flagged at once.
            If Not IsDate(txt_DtEmissao.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "Data de Emissão da Correção é Obrigatório.")
            End If
            If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Descrição da Correção é Obrigatório.")
            End If
            ' An empty or invalid time is not an error; it is replaced with the server time.
            If Not IsDate(txt_Hora_Emissao.Text) Then
                txt_Hora_Emissao.Text = Busca_DataHora_Servidor(3)
            End If
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If
            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()
            Call Loading_Inicia()
            With TbPre_VendaItens
                ' State 0 means closed. The WHERE clause selects no existing entry, which gives an
                ' empty updatable recordset for AddNew. After Localizar the recordset is already
                ' open on the loaded row, so the assignments below edit that row.
                If .State = 0 Then
                    Dim Ds_Sql As String
                    Ds_Sql = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO WHERE (CD_LANCAMENTO = 0)"
                    ' CursorType 2 and LockType 2 are ADO's dynamic cursor and pessimistic lock.
                    .Open(Ds_Sql, , 2, 2)
                    Ds_Sql = String.Empty
                End If
                ' A non-numeric ID means an insert. Only inserts record the creating user and get
                ' the next item number for this entry from Busca_MaxItem.
                If Not IsNumeric(lbl_ID.Text) Then
                    .AddNew()
                    !CD_USUARIO = Codigo_Usuario
                    ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO", "CD_LANCAMENTO = " & CLng(ed_Lancamento.Text))
                End If
                !CD_LANCAMENTO = ed_Lancamento.Text
                !CD_ITEM = ed_Item.Text
                !CD_USUARIOAT = Codigo_Usuario
                !DS_CORRECAO = txt_Motivo_VlUnitario.Text
                !DT_CORRECAO = txt_DtEmissao.Text
                !HR_CORRECAO = txt_Hora_Emissao.Text
                !DT_ATUALIZACAO = Busca_DataHora_Servidor(4)
                ' If Update or any assignment throws, the catch block cancels the pending change
                ' so the recordset is not left in edit mode.
                .Update()
            End With
            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            ' After an insert, the new identity value is put in lbl_ID. This makes the next save
            ' an update and lets Transmit and Email run. Both branches then reload the item so
            ' that view-only fields such as status and logins appear.
            If Not IsNumeric(lbl_ID.Text) Then
                lbl_ID.Text = Busca_Identity("TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO")
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            Else
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            End If
            frm_Principal.st_Status.Text = "Aguarde... Gerando Contabilização do Lançamento."
            Application.DoEvents()
            st_Status.Text = "Pronto."
        Catch ex As Exception
            TbPre_VendaItens.CancelUpdate()
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the row for the current entry and the item number in Codigo_Pesquisado from the SEL_
    ''' view, then refreshes the header and grid and switches to view mode. It does nothing when
    ''' Codigo_Pesquisado is 0.
    ''' </summary>
    Private Sub Localizar()
        Try
            ' Callers must set Codigo_Pesquisado first. It is cleared after the query, so a second
            ' call without setting it again exits here.
            If Codigo_Pesquisado = 0 Then Exit Sub
            Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()
            Call Loading_Inicia()
            With TbPre_VendaItens
                ' State 1 means open. Reopening replaces whatever row Gravar or an earlier search
                ' had positioned.
                If .State = 1 Then .Close()
                Dim Ds_Sql As String
                Ds_Sql = "SELECT * FROM DBO.SEL_NOTAS_FATURAMENTO_CARTA_CORRECAO WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM = " & CLng(Codigo_Pesquisado) & ")"
                .Open(Ds_Sql, , 2, 2)
                Codigo_Pesquisado = Nothing
                Ds_Sql = String.Empty
                ' When no row is found, the form is still switched to view mode on the cleared
                ' fields.
                If .RecordCount <= 0 Then
                    Call Controla_Botoes(4)
                    Call Loading_Fim()
                    Exit Sub
                End If
                If IsNumeric(!CD_ID.Value) Then
                    lbl_ID.Text = !CD_ID.Value
                End If
                If IsNumeric(!CD_ITEM.Value) Then
                    ed_Item.Text = !CD_ITEM.Value
                End If
                ' The status text is built as "code : description", for example "135 : text". If
                ' the description is null, the whole field is blanked, even when a code was
                ' present.
                If IsNumeric(!CD_STATUS_RETORNO_CCE.Value) Then
                    ed_Status_CCE.Text = !CD_STATUS_RETORNO_CCE.Value
                Else
                    ed_Status_CCE.Text = ""
                End If
                If Not IsDBNull(!DS_STATUS_RETORNO_CCE.Value) Then
                    ed_Status_CCE.Text = ed_Status_CCE.Text & " : " & !DS_STATUS_RETORNO_CCE.Value
                Else
                    ed_Status_CCE.Text = ""
                End If
                If Not IsDBNull(!DS_CORRECAO.Value) Then
                    txt_Motivo_VlUnitario.Text = !DS_CORRECAO.Value
                End If
                If Not IsDBNull(!NR_PROTOCOLO_CCE.Value) Then
                    ed_NrProtocoloCCE.Text = !NR_PROTOCOLO_CCE.Value
                End If
                If IsDate(!DT_CORRECAO.Value) Then
                    txt_DtEmissao.Text = !DT_CORRECAO.Value
                End If
                If IsDate(!HR_CORRECAO.Value) Then
                    ' Only the time part is shown, so a stored date-time such as a full timestamp
                    ' appears as HH:mm:ss.
                    txt_Hora_Emissao.Text = Format(!HR_CORRECAO.Value, "HH:mm:ss")
                End If
                If IsDate(!DT_CADASTRO.Value) Then
                    lbl_DtCadastro.Text = !DT_CADASTRO.Value
                End If
                If IsDate(!DT_ATUALIZACAO.Value) Then
                    lbl_DtAtualizacao.Text = !DT_ATUALIZACAO.Value
                End If
                'Usuários.
                st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                If Not IsDBNull(!DS_LOGIN.Value) Then
                    lbl_Usuario.Text = !DS_LOGIN.Value
                End If
                If Not IsDBNull(!DS_LOGINAT.Value) Then
                    lbl_UsuarioAt.Text = !DS_LOGINAT.Value
                End If
            End With
            ' Stores the focused control's text in the shared txt_DescCampo. The Validating
            ' handler of the description compares against it to skip unchanged text.
            If Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text
            Call Carrega_Dados_Cabecalho()
            Call Carrega_Grid_Itens()
            Call Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Prepares a blank insert. Comando 0 is the user's New action, which is refused when New is
    ''' disabled and offers to save an open edit first. Comando 2 comes from Excluir and closes the
    ''' shared recordset.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try
            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()
            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub
                ' A disabled btn_Editar means the screen is in insert or edit mode. When Load
                ' calls Novo(0), this can prompt before any record exists, depending on the button
                ' states the form starts with.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If
            If Comando = 2 Then
                If TbPre_VendaItens.State = 1 Then TbPre_VendaItens.Close()
            End If
            Call Type_Cast(Me)
            Call Formata_Campos()
            Call Controla_Botoes(1)
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the entry, customer, user, document and emission date from the open
    ''' frm_Notas_Faturamento. ed_Lancamento is the key that every query here converts with CLng, so
    ''' that form must have an entry loaded.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try
            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()
            ed_Lancamento.Text = frm_Notas_Faturamento.lbl_Cod.Text
            ed_Entidade.Text = frm_Notas_Faturamento.txt_Cliente.Text
            lbl_Entidade.Text = frm_Notas_Faturamento.lbl_Cliente.Text
            ed_Usuario.Text = frm_Notas_Faturamento.lbl_Usuario.Text
            ed_Documento.Text = frm_Notas_Faturamento.ed_Documento.Text
            ed_DtEmissao.Text = frm_Notas_Faturamento.txt_DtEmissao.Text
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Only updates the status bar. Gravar and Controla_Botoes(1) call it before their own work.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the grid with all corrections of the current entry ordered by item. It uses a new
    ''' DataSet each time, and Relatorio reads that DataSet to find the highest item.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()
        Try
            Dim Ds_Sql As String = ""
            Ds_Pesquisa = New Data.DataSet
            Bs_Pesquisa = New BindingSource
            ' OleDb uses positional "?" placeholders, so the single parameter added below binds to
            ' CD_LANCAMENTO.
            Ds_Sql = "SELECT * FROM DBO.SEL_NOTAS_FATURAMENTO_CARTA_CORRECAO WHERE (CD_LANCAMENTO = ?) ORDER BY CD_ITEM"
            st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()
            Loading_Inicia()
            ' A separate OleDb adapter is built from the ADO connection's connection string, so
            ' the grid query runs on its own connection.
            Dim Dacpesquisa As New OleDbDataAdapter(Ds_Sql, ConexaoBd.CnBanco.ConnectionString)
            Dacpesquisa.SelectCommand.Parameters.AddWithValue("?", CLng(ed_Lancamento.Text))
            Dacpesquisa.Fill(Ds_Pesquisa, "SEL_NOTAS_FATURAMENTO_CARTA_CORRECAO")
            Bs_Pesquisa.DataSource = Ds_Pesquisa
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_NOTAS_FATURAMENTO_CARTA_CORRECAO").TableName
            dgv_Detalhamento.DataSource = Bs_Pesquisa
            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                ' Reselects the row remembered from the last double-click or delete. Row 0 is
                ' deselected first because it is selected by default after binding.
                If Linha_Atual > 0 Then
                    dgv_Detalhamento.Rows(0).Selected = False
                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                End If
            End If
            Call Loading_Fim()
            Ds_Sql = String.Empty
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Renumbers the items of the current entry as 1, 2, 3... in their existing CD_ITEM order, so
    ''' that a deletion leaves no gap. For example, items 1, 3 and 4 become 1, 2 and 3.
    ''' </summary>
    Private Sub Atualiza_Item()
        Try
            Dim TbPre_Venda_Itens_Novo As New ADODB.Recordset
            Dim TbPre_Venda_Itens_Novo_Sql As String
            With TbPre_Venda_Itens_Novo
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseServer
                TbPre_Venda_Itens_Novo_Sql = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") ORDER BY CD_ITEM"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPre_Venda_Itens_Novo, TbPre_Venda_Itens_Novo_Sql)
                TbPre_Venda_Itens_Novo_Sql = String.Empty
                If .RecordCount > 0 Then
                    Dim Novo_Item As Integer = 1
                    .MoveFirst()
                    ' Each row is updated by a separate statement while the server cursor walks
                    ' the rows in ascending order. With distinct item numbers of 1 or more, the
                    ' new number never exceeds the current one, and later rows all hold larger
                    ' numbers, so no update lands on an item still waiting to be renumbered.
                    While Not .EOF()
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO SET CD_ITEM = " & Novo_Item & " WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM = " & CLng(!CD_ITEM.Value) & ")")
                        Novo_Item += 1
                        .MoveNext()
                    End While
                End If
                .Close()
                TbPre_Venda_Itens_Novo = Nothing
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Centers two headers. It then stops the grid from creating columns itself, so the designer
    ''' columns named CD_ITEM and DT_CORRECAO must exist.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DT_CORRECAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Closes whichever recordsets are still open (State 1) and drops them before releasing the
    ''' form through Libera_Form.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_Carta_Correcao_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbPre_VendaItens.State = 1 Then TbPre_VendaItens.Close()
            TbPre_VendaItens = Nothing
            If TbPre_Venda_Total.State = 1 Then TbPre_Venda_Total.Close()
            TbPre_Venda_Total = Nothing
            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing
            Call Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Central dispatcher for the shortcut keys that the toolbar buttons also send. Each key acts
    ''' only without Shift, and anything else falls through unhandled.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_Carta_Correcao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            '---------------------------------Teclas Padrões---------------------------------
            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                Call Novo(0)
                If txt_DtEmissao.Enabled = True Then
                    txt_DtEmissao.Focus()
                End If
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = False Then
                e.Handled = False
                Call Gravar(0)
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = False Then
                e.Handled = False
                Call Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then
                e.Handled = False
                Call Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Call Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then
                ' Focus is moved to the date first, so its Validating runs before Cancelar
                ' replaces the field contents.
                e.Handled = False
                If txt_DtEmissao.Enabled = True Then
                    txt_DtEmissao.Focus()
                End If
                Call Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO", "SEL_NOTAS_FATURAMENTO_CARTA_CORRECAO")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Enter_Tab is given every key typed anywhere on the form.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_Carta_Correcao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' When the form was opened from a registration caller with an item number, it loads that item
    ''' and returns early. In that case the header alignment and maximize below are skipped;
    ''' Localizar fills the header and grid itself.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_Carta_Correcao_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Call Localizar()
                        Exit Sub
                    End If
            End Select
            Alinha_Header()
            Carrega_Grid_Itens()
            Carrega_Dados_Cabecalho()
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Loads permissions before anything that reads TbPermissoes, binds both shared recordsets to
    ''' the main connection with server-side cursors, and starts on a blank new record.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_Carta_Correcao_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call Get_Permissao_Usuario(TbPermissoes, Me) ' Autenticação de Acessos por usuários.
            Call Dicas_BarraMenu(Me, bar_Menu) ' Cria Ajuda Dicas.
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)
            With TbPre_VendaItens
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseServer
            End With
            With TbPre_Venda_Total
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseServer
            End With
            Call Novo(0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Only users with alter permission are asked to save. Cancel keeps the form open, Yes saves,
    ''' and No clears the error marks and disposes the form when the MDI parent is closing.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_Carta_Correcao_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes!X_Alterar = True Then
                If btn_Editar.Enabled = False Then
                    Select Case MsgBox(Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel : e.Cancel = True : Exit Sub
                        Case MsgBoxResult.Yes : Call Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then Call Me.Dispose()
                    End Select
                End If
                ' Any error mark still left, for example from a failed save, cancels the close.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Like the other toolbar handlers, it sends the configured key so the KeyDown handler does the
    ''' work.
    ''' </summary>
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the double-clicked grid row by its item number and remembers its index for reselection
    ''' after later reloads.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub
            Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
            Linha_Atual = dgv_Detalhamento.CurrentRow.Index
            Call Localizar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Motivo_VlUnitario_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.GotFocus
        Call ComFocus(txt_Motivo_VlUnitario, "Descrição da Correção", 0)
    End Sub
    Private Sub txt_Motivo_VlUnitario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.LostFocus
        Call SemFocus(txt_Motivo_VlUnitario, 1)
    End Sub
    ''' <summary>
    ''' Enter with any modifier combination other than exactly Ctrl asks to save the item.
    ''' Ctrl+Enter skips the prompt.
    ''' </summary>
    Private Sub txt_Motivo_VlUnitario_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Motivo_VlUnitario.KeyDown
        If e.Modifiers <> Keys.Control Then
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                If MsgBox("Confirma Gravar o Item?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    Call Gravar(0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The error mark is updated only when the text differs from the value held in txt_DescCampo,
    ''' so leaving the field unchanged keeps the current mark. Whitespace-only text counts as empty.
    ''' </summary>
    Private Sub txt_Motivo_VlUnitario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Motivo_VlUnitario.Validating
        If txt_Motivo_VlUnitario.Text <> Variaveis.txt_DescCampo Then
            If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Descrição da Correção.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
            End If
        End If
    End Sub
    Private Sub btn_Historico_Alteracoes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

    Private Sub txt_DtEmissao_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_DtEmissao.GotFocus
        Call ComFocus(txt_DtEmissao, "Data de Emissão da Correção.", 0)
    End Sub
    Private Sub txt_DtEmissao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtEmissao.LostFocus
        Call SemFocus(txt_DtEmissao, 1)
    End Sub
    ''' <summary>
    ''' Each typed character is replaced with the character code that Numeros returns for it.
    ''' </summary>
    Private Sub txt_DtEmissao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtEmissao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' An empty date is allowed to lose focus because Gravar reports it. A non-empty date that
    ''' Format_Data rejects keeps focus in the field.
    ''' </summary>
    Private Sub txt_DtEmissao_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtEmissao.Validating
        Try
            If Trim(txt_DtEmissao.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtEmissao, txt_DtEmissao.Text)) Then
                    e.Cancel = True
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Saves an open edit, then builds, signs, schema-validates and sends the CC-e for the loaded
    ''' item. It reloads the item to show the returned status and opens the email step when that
    ''' status starts with "135".
    ''' </summary>
    Private Sub btn_Transmitir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Transmitir.Click
        Try
            If TbPermissoes!X_ALTERAR = True Then
                If btn_Editar.Enabled = False Then   'Z4 permitiu alterar e não está pesmissionado
                    Call Gravar(0)
                    If Not IsNumeric(lbl_ID.Text) Then Exit Sub
                End If
            End If
            ' A saved record with numeric ID, item and entry is required, because they name the
            ' XML files and database rows used below.
            If Not IsNumeric(lbl_ID.Text) Then Exit Sub
            If Not IsNumeric(ed_Item.Text) Then Exit Sub
            If Not IsNumeric(ed_Lancamento.Text) Then Exit Sub
            If Mid(ed_Status_CCE.Text, 1, 3) = "135" Then
                MsgBox("CC-e já Encontra-se Autorizada!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If
            Dim N_Fe As New nfe
            Dim Id_Operacao As String
            ' The certificate name is asked from nfe only when the certificate service is not used
            ' and no name is cached in Ds_Nome_Certificado. An empty answer stops the
            ' transmission.
            If Not CentralCertificadosServico.ObterUsoCentralCertificados() AndAlso Trim(Ds_Nome_Certificado) = "" Then
                Ds_Nome_Certificado = N_Fe.Busca_Nome_X509
                If Trim(Ds_Nome_Certificado) = "" Then Exit Sub
            End If
            ' The operation ID is the invoice's NFE field followed by the item as two digits. For
            ' example, NFE text "4455" with item 3 gives "445503". This ID names both the
            ' Validacao and Assinadas XML files.
            Id_Operacao = frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00")
            N_Fe.XML_Carta_Correcao_Faturamento(ed_Lancamento.Text, Id_Operacao, ed_Item.Text)
            ' This first pass signs into the Validacao folder only to check the XML before asking
            ' the user. The schema file version is read from SEL_NFE_LAYOUT. If signing returns an
            ' empty string, validation is skipped and the flow continues to the prompt.
            If N_Fe.Assinar(Id_Operacao, "4", Ds_Nome_Certificado, "Validacao") <> "" Then
                'Valida Assinatura 
                If Not N_Fe.ValidaXml(My.Application.Info.DirectoryPath & "\CCe\Validacao\ID110110" & Id_Operacao & ".xml", My.Application.Info.DirectoryPath & "\CCe\Schemas\CCe_v" & Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_VERSAO", "SEL_NFE_LAYOUT", "DS_LAYOUT = 'CCe'", "", "", False) & ".xsd") Then
                    ' An invalid XML is stored with code 4 so it can be inspected, and nothing is
                    ' sent.
                    N_Fe.Grava_XML_DataBase(lbl_ID.Text, frm_Notas_Faturamento.ed_NFE.Text, My.Application.Info.DirectoryPath & "\CCe\Validacao\ID110110" & Id_Operacao & ".xml", 4)
                    Call Loading_Fim()
                    Exit Sub
                End If
            End If
            If MsgBox("Deseja Transmitir a Carta de Correção Eletrônica CC-e?", MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                      My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Call Loading_Inicia()
            ' The XML is rebuilt and signed again into the Assinadas folder; this is the file that
            ' is validated, stored and sent.
            N_Fe.XML_Carta_Correcao_Faturamento(ed_Lancamento.Text, Id_Operacao, ed_Item.Text)
            If N_Fe.Assinar(Id_Operacao, "4", Ds_Nome_Certificado, "Assinadas") <> "" Then
                'Valida Assinatura 
                If Not N_Fe.ValidaXml(My.Application.Info.DirectoryPath & "\CCe\Assinadas\ID110110" & Id_Operacao & ".xml", My.Application.Info.DirectoryPath & "\CCe\Schemas\CCe_v" & Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_VERSAO", "SEL_NFE_LAYOUT", "DS_LAYOUT = 'CCe'", "", "", False) & ".xsd") Then
                    Me.Cursor = Cursors.Default
                    Call Loading_Fim()
                    Exit Sub
                End If
                ' The signed XML is stored before the web service call. WS_Endereco supplies the
                ' RecepcaoEvento address used for the send.
                N_Fe.Grava_XML_DataBase(lbl_ID.Text, frm_Notas_Faturamento.ed_NFE.Text, My.Application.Info.DirectoryPath & "\CCe\Assinadas\ID110110" & Id_Operacao & ".xml", 4)
                N_Fe.WS_EnviarCCE(Ds_Nome_Certificado, N_Fe.WS_Endereco("RecepcaoEvento"), Id_Operacao, 1)
            End If
            ' Reloading reads the status and protocol that the send left in the database, and the
            ' "135" check below depends on that refresh.
            Codigo_Pesquisado = ed_Item.Text
            Call Localizar()
            Me.Cursor = Cursors.Default
            Call Loading_Fim()
            If Mid(ed_Status_CCE.Text, 1, 3) = "135" Then
                Call btn_Email_Click(Me, New EventArgs)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Hora_Emissao_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Hora_Emissao.GotFocus
        Call ComFocus(txt_Hora_Emissao, "Hora de Emissão.", 0)
    End Sub
    Private Sub txt_Hora_Emissao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Hora_Emissao.LostFocus
        Call SemFocus(txt_Hora_Emissao, 1)
    End Sub
    Private Sub txt_Hora_Emissao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Hora_Emissao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Empty time is allowed here because Gravar fills it from the server. A non-empty time
    ''' rejected by Format_Hora keeps focus.
    ''' </summary>
    Private Sub txt_Hora_Emissao_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Hora_Emissao.Validating
        Try
            If Trim(txt_Hora_Emissao.Text) <> "" Then
                If Not Format_Hora(txt_Hora_Emissao, txt_Hora_Emissao.Text) Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' For an authorized correction, rebuilds the distribution file in the Assinadas folder: the
    ''' stored signed event wrapped with a retEvento built from the stored protocol fields. It then
    ''' opens frm_Email. Other statuses do nothing.
    ''' </summary>
    Private Sub btn_Email_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Email.Click
        Try
            If Not IsNumeric(lbl_ID.Text) Then Exit Sub
            If Not IsNumeric(ed_Item.Text) Then Exit Sub
            If Not IsNumeric(ed_Lancamento.Text) Then Exit Sub
            If Mid(ed_Status_CCE.Text, 1, 3) = "135" Then
                If MsgBox("Enviar Informações Carta Correção para o Destinatário/Cliente?", MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                      My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
                Dim Ds_Sql As String = String.Empty
                Dim Ds_Xml As String = String.Empty
                Dim N_Fe As New nfe
                frm_Principal.st_Status.Text = "Aguarde... Buscando XML do Lançamento."
                Application.DoEvents()
                Dim TbBusca As New ADODB.Recordset
                With TbBusca
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseServer
                    ' Joins the correction view with the invoice table to get the NF-e key, and
                    ' selects by the unique CD_ID of the loaded record.
                    Ds_Sql = "SELECT CCE.IM_XML AS IM_XML, CCE.NR_PROTOCOLO_CCE AS NR_PROTOCOLO_CCE, CCE.NR_AMBIENTE_CCE AS NR_AMBIENTE_CCE, " &
                                    "CCE.DS_VERSAO_CCE AS DS_VERSAO_CCE, CCE.DT_PROTOCOLO_CCE AS DT_PROTOCOLO_CCE, CCE.HR_CORRECAO AS HR_CORRECAO , " &
                                            "CCE.CD_STATUS_RETORNO_CCE AS CD_STATUS_RETORNO_CCE,  CCE. DS_STATUS_RETORNO_CCE AS DS_STATUS_RETORNO, " &
                                            "NFAT.NR_CHAVE_NFE AS NR_CHAVE_NFE, CCE.DS_UF_FILIAL, CCE.NR_CPFCNPJ_CLIENTE " &
                                    "FROM DBO.SEL_NOTAS_FATURAMENTO_CARTA_CORRECAO CCE " &
                                    "INNER JOIN DBO.TBL_NOTAS_FATURAMENTO NFAT  ON CCE.CD_LANCAMENTO = NFAT.CD_LANCAMENTO " &
                                    "WHERE (CD_ID = " & CLng(lbl_ID.Text) & ")"
                    .Open(Ds_Sql, , 2, 2)
                    Codigo_Pesquisado = Nothing
                    Ds_Sql = String.Empty
                    If .RecordCount > 0 Then
                        Dim NR_PROTOCOLO_CCE As String = !NR_PROTOCOLO_CCE.Value
                        Dim NR_AMBIENTE_CCE As String = !NR_AMBIENTE_CCE.Value
                        Dim DS_VERSAO_CCE As String = !DS_VERSAO_CCE.Value
                        ' Combines the protocol date with the correction time and a fixed "-03:00"
                        ' suffix into the pattern yyyy-MM-ddTHH:mm:ss-03:00. Replacing "/" with
                        ' "-" covers date separators that follow the culture.
                        Dim DT_PROTOCOLO_CCE As String = Mid(Replace(Format(CDate(!DT_PROTOCOLO_CCE.Value), "yyyy-MM-dd"), "/", "-"), 1, 10) & "T" &
                            Mid(Format(CDate(!HR_CORRECAO.Value), "HH:mm:ss"), 1, 10) & "-03:00"
                        Dim CD_STATUS_RETORNO_CCE As String = !CD_STATUS_RETORNO_CCE.Value
                        Dim DS_STATUS_RETORNO As String = !DS_STATUS_RETORNO.Value
                        Dim NR_CHAVE_NFE As String = !NR_CHAVE_NFE.Value
                        Dim COD_UF_FILIAL As String = N_Fe.UF_N(!DS_UF_FILIAL.Value)
                        ' Strips ".", "/" and "-" so a formatted document number is written as
                        ' digits only; for example, "12.3/4-5" becomes "12345".
                        Dim NR_CPFCNPJ_CLIENTE As String = Replace(Replace(Replace(!NR_CPFCNPJ_CLIENTE.Value, "/", ""), "-", ""), ".", "")
                        ' Without a stored signed XML no file is written, but frm_Email is still
                        ' opened below.
                        If Not IsDBNull(!IM_XML.Value) Then
                            Dim image1() As Byte = !IM_XML.Value
                            Dim ms As New System.IO.MemoryStream(image1)
                            ' The old file is deleted first because OpenOrCreate does not
                            ' truncate. Without the delete, a shorter new XML would keep the tail
                            ' of the previous one.
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\CCe\Assinadas\ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml") = True Then
                                System.IO.File.Delete(My.Application.Info.DirectoryPath & "\CCe\Assinadas\ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml")
                            End If
                            Dim fs As New IO.FileStream(My.Application.Info.DirectoryPath & "\CCe\Assinadas\ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml", IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
                            fs.Write(image1, 0, ms.Length)
                            fs.Close()
                            ms = Nothing
                            image1 = Nothing
                            ' The bytes just written are read back as text so the XML declaration
                            ' can be removed and the content embedded inside the wrapper.
                            Dim Arquivo_XML As IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\CCe\Assinadas\ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml")
                            Ds_Xml = Arquivo_XML.ReadToEnd()
                            Arquivo_XML.Close()
                            ' Both lowercase and uppercase "utf-8" declarations are removed, so
                            ' the output file keeps only the one declaration written at its top.
                            Ds_Xml = Replace(Ds_Xml, "<?xml version=""1.0"" encoding=""utf-8""?>", "")
                            Ds_Xml = Replace(Ds_Xml, "<?xml version=""1.0"" encoding=""UTF-8""?>", "")
                            ' CreateText overwrites the same file that was just read, so the
                            ' signed-only XML is replaced by the wrapped distribution XML.
                            Dim Arquivo_Email_XML As IO.StreamWriter = System.IO.File.CreateText(My.Application.Info.DirectoryPath & "\CCe\Assinadas\ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml")
                            Arquivo_Email_XML.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                            frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - CC-e."
                            Application.DoEvents()
                            Arquivo_Email_XML.Write("<procEventoNFe versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">")
                            frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Dados."
                            Application.DoEvents()
                            Arquivo_Email_XML.Write(Ds_Xml)
                            frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Versão."
                            Application.DoEvents()
                            ' The retEvento block is written from the stored database fields and
                            ' not from a saved web service response. The tpEvento value is the
                            ' same code used in the file names.
                            Arquivo_Email_XML.Write("<retEvento versao=""1.00"">")
                            frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Protocolo."
                            Application.DoEvents()
                            Arquivo_Email_XML.Write("<infEvento Id=""ID" & NR_PROTOCOLO_CCE & """>")
                            Arquivo_Email_XML.Write("<tpAmb>" & NR_AMBIENTE_CCE & "</tpAmb>")
                            Arquivo_Email_XML.Write("<verAplic>" & DS_VERSAO_CCE & "</verAplic>")
                            Arquivo_Email_XML.Write("<cOrgao>" & COD_UF_FILIAL & "</cOrgao>")
                            Arquivo_Email_XML.Write("<cStat>" & CD_STATUS_RETORNO_CCE & "</cStat>")
                            Arquivo_Email_XML.Write("<xMotivo>" & DS_STATUS_RETORNO & "</xMotivo>")
                            Arquivo_Email_XML.Write("<chNFe>" & NR_CHAVE_NFE & "</chNFe>")
                            Arquivo_Email_XML.Write("<tpEvento>110110</tpEvento>")
                            ' The event sequence number is the item number as shown, not padded
                            ' like the file name.
                            Arquivo_Email_XML.Write("<nSeqEvento>" & ed_Item.Text & "</nSeqEvento >")
                            Arquivo_Email_XML.Write("<CNPJDest>" & NR_CPFCNPJ_CLIENTE & "</CNPJDest>")
                            Arquivo_Email_XML.Write("<dhRegEvento>" & DT_PROTOCOLO_CCE & "</dhRegEvento>")
                            Arquivo_Email_XML.Write("<nProt>" & NR_PROTOCOLO_CCE & "</nProt>")
                            Arquivo_Email_XML.Write("</infEvento>")
                            Arquivo_Email_XML.Write("</retEvento>")
                            Arquivo_Email_XML.Write("</procEventoNFe>")
                            Arquivo_Email_XML.Close()
                        End If
                    End If
                    .Close()
                End With
                TbBusca = Nothing
                frm_Principal.st_Status.Text = "Pronto."
                N_Fe = Nothing
                ' The caller name is recorded before opening frm_Email.
                frm_Chamou = Me.Name
                Call Centra_Pesquisa_Sem_Maximizar(frm_Email)
            Else
                Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
