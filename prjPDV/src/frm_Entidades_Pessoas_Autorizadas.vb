Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports ADODB
Imports System.Management
Imports DirectShowLib
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Runtime.InteropServices

''' <summary>
''' Codigo_Pesquisado, frm_Nome, frm_Chamou and Ds_Formula_Relatorio are not members of this class
''' and are shared with other forms, so whatever value is set before Shown or Localizar runs decides
''' which record is loaded.
''' </summary>
Public Class frm_Entidades_Pessoas_Autorizadas

    ''' <summary>
    ''' Holds the row currently on screen. Localizar reopens it on the view
    ''' SEL_ENTIDADES_PESSOAS_AUTORIZADAS. Gravar opens it only when it is closed, so an update
    ''' after Localizar changes the loaded row, and only Novo(2) or FormClosed close it again.
    ''' </summary>
    Dim TbVendedorItens As New ADODB.Recordset
    Dim TbVendedor_Total As New ADODB.Recordset
    ''' <summary>
    ''' Filled by Get_Permissao_Usuario in Load. Its X_INCLUIR, X_ALTERAR and X_EXCLUIR flags decide
    ''' which buttons Controla_Botoes enables, and X_ALTERAR also decides whether Relatorio and
    ''' FormClosing offer to save.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset
    ''' <summary>
    ''' Grid row index taken on double click. Carrega_Grid_Itens reselects it only when it is above
    ''' 0, and Excluir lowers it by one. Example: double-click row 3, delete it, and Linha_Atual
    ''' becomes 2, so after renumbering the row just above is selected.
    ''' </summary>
    Dim Linha_Atual As Integer
    ''' <summary>
    ''' Set in Shown from frm_Nome. While it equals "frm_PesqEntidades_Pessoas_Autorizadas", Novo
    ''' and Alterar return at once and the header comes from the search grid's current row, so the
    ''' form only displays.
    ''' </summary>
    Dim frm_Detalhamento As String
    ''' <summary>
    ''' Only Stopped and Running are ever assigned. btn_Ativar_Click enables capture only when
    ''' Captura_Video reached Running.
    ''' </summary>
    Dim CurrentState As PlayState = PlayState.Stopped
    ''' <summary>
    ''' "0X8000" parsed in base 16 gives 32768, so WM_GRAPHNOTIFY starts as 32769. Captura_Video
    ''' assigns both again with the same values before building a graph.
    ''' </summary>
    Dim D As Integer = Convert.ToInt32("0X8000", 16)
    ''' <summary>
    ''' VideoWindow, MediaControl and MediaEventEx are casts of the single FilterGraph that
    ''' Get_Interfaces creates. Fechar_Camera releases all of them and sets them back to Nothing,
    ''' which is why WndProc and HandleGraphEvent test for Nothing first.
    ''' </summary>
    Dim VideoWindow As IVideoWindow = Nothing
    Dim MediaControl As IMediaControl = Nothing
    Dim MediaEventEx As IMediaEventEx = Nothing
    Dim GraphBuilder As IGraphBuilder = Nothing
    Dim CaptureGraphBuilder As ICaptureGraphBuilder2 = Nothing
    ''' <summary>
    ''' Message number that Get_Interfaces registers with SetNotifyWindow; WndProc compares each
    ''' incoming message to it to know when graph events are queued.
    ''' </summary>
    Dim WM_GRAPHNOTIFY As Integer = D + 1
    ''' <summary>
    ''' Registers the running graph in the Running Object Table for the length of a preview;
    ''' Fechar_Camera disposes it and sets it to Nothing.
    ''' </summary>
    Dim rot As DsROTEntry = Nothing
    ''' <summary>
    ''' The current and previous screen snapshots from Carrega_Vetor_Dados_Tela. Controla_Botoes(1)
    ''' resets both to one element, so the first browse pass after an entry only records a baseline;
    ''' a later browse pass, after Anterior holds a real snapshot, hands both to
    ''' Grava_Vetor_Dados_Tela.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

    Public Enum PlayState As Integer
        Stopped = 0
        Paused = 1
        Running = 2
        Init = 3
    End Enum

    ''' <summary>
    ''' Icons are taken by fixed index from frm_Principal.img_Menus, so reordering that image list
    ''' changes what these buttons show; index 3 is skipped and the history button uses 96.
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

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 1 prepares a new entry, 3 opens the loaded record for editing and 4 returns to
    ''' browse; any other value changes only the status text. When the user has none of the three
    ''' permissions, every command leaves the form locked.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try

            st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status text repaint before the work below starts; the same pattern
            ' is repeated throughout the form.
            Application.DoEvents()

            ' With no include, delete or alter right, fields and action buttons are locked
            ' whatever Comando asks; btn_Cancelar is left as it was.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then

                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

            Else

                Select Case Comando

                    Case 1

                        ' Without include permission the form is still cleared and given the next
                        ' item number, but fields stay locked and nothing can be saved.
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then

                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True

                        Else

                            Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False

                        End If

                        ' Both snapshots shrink to one element, so the next browse pass starts a
                        ' new baseline instead of comparing against the previous record.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        If txt_Pessoa_Autorizada.Enabled = True Then txt_Pessoa_Autorizada.Focus()

                        ' The next CD_ITEM comes from Busca_MaxItem filtered by the entity code in
                        ' frm_Clientes.lbl_Cod, which runs before Carrega_Dados_Cabecalho fills
                        ' ed_Vendedor.
                        ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_ENTIDADES_PESSOAS_AUTORIZADAS", "CD_ENTIDADE = " & frm_Clientes.lbl_Cod.Text)

                        Formata_Campos()

                        Carrega_Dados_Cabecalho()
                        frm_Principal.ErrorProvider.Clear()

                    Case 3

                        ' Without alter permission the command changes nothing and the buttons
                        ' stay in browse state.
                        If TbPermissoes.Fields("X_ALTERAR").Value <> True Then Exit Select

                        Habilita_Campo(1, Me)
                        btn_Salvar.Enabled = True
                        btn_Editar.Enabled = False

                        ' Deleting from edit mode also needs its own X_EXCLUIR flag, apart from
                        ' X_ALTERAR.
                        If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                            btn_Excluir.Enabled = True
                        Else
                            btn_Excluir.Enabled = False
                        End If

                        btn_Cancelar.Enabled = True

                    Case 4

                        ' Browse state: fields locked, Novo and Editar follow the include and
                        ' alter flags, and Salvar, Excluir and Cancelar are off. A disabled
                        ' btn_Editar therefore marks an entry or edit in progress for the rest of
                        ' the form.
                        Habilita_Campo(2, Me)
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then btn_Novo.Enabled = True Else btn_Novo.Enabled = False
                        btn_Salvar.Enabled = False
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then btn_Editar.Enabled = True Else btn_Editar.Enabled = False
                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False
                        frm_Principal.ErrorProvider.Clear()

                        ' The screen is captured after the buttons are set, so the snapshot holds
                        ' the values as loaded or as just saved.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        ' A length above 1 means a real earlier snapshot exists; only then does
                        ' the change history get written, comparing earlier and current values for
                        ' the row in lbl_ID.
                        If Vetor_Dados_Anterior.Length > 1 Then Grava_Vetor_Dados_Tela(Me, "TBL_ENTIDADES_PESSOAS_AUTORIZADAS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)

                        ' The snapshot just taken becomes the baseline for the next browse pass.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select

            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' A report needs a saved row. An unsaved entry is saved first and the method stops if lbl_ID
    ''' is still not numeric, for example when validation refused the save. A record being edited,
    ''' marked by a disabled btn_Editar, is offered a save.
    ''' </summary>
    Private Sub Relatorio()
        Try

            If IsNumeric(lbl_ID.Text) = False Then

                Gravar(0)

                If IsNumeric(lbl_ID.Text) = False Then Exit Sub

            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True AndAlso btn_Editar.Enabled = False Then

                If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then Gravar(0)

            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The formula filters the report by entity only, so it lists every authorized person
            ' of that entity; Val turns empty text into 0.
            Ds_Formula_Relatorio = "{SEL_ENTIDADES_PESSOAS_AUTORIZADAS.CD_ENTIDADE} = " & Val(ed_Vendedor.Text)

            Centra_Relatorio("rel_Vendedor_Comissao.lay", "DADOS DA COMISSÃO.", "Relatório de Comissão Agrupada", False, 0)

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The Editar button state is the gate: Controla_Botoes(4) enables it only with X_ALTERAR, and
    ''' detail mode never edits.
    ''' </summary>
    Private Sub Alterar()
        Try

            If frm_Detalhamento = "frm_PesqEntidades_Pessoas_Autorizadas" Then Exit Sub
            If btn_Editar.Enabled = False Then Exit Sub

            Controla_Botoes(3)

            If txt_Pessoa_Autorizada.Enabled = True Then txt_Pessoa_Autorizada.Focus()

            st_Status.Text = "Pronto."

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' A saved record (numeric lbl_ID) is reloaded by its item number, discarding edits; an unsaved
    ''' entry is reset and gets a fresh item number via Controla_Botoes(1).
    ''' </summary>
    Private Sub Cancelar()
        Try

            If IsNumeric(lbl_ID.Text) = True Then

                Codigo_Pesquisado = CLng(ed_Item.Text)
                Localizar()

            Else

                Type_Cast(Me)
                Controla_Botoes(1)

            End If

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' For a saved record, rows are deleted by entity plus item, the rest are renumbered, the grid
    ''' reloads and a blank entry opens; for an unsaved entry the user only confirms abandoning it.
    ''' Both prompts default to No through vbDefaultButton2.
    ''' </summary>
    Private Sub Excluir()
        Try

            If btn_Excluir.Enabled = False Then Exit Sub

            st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(lbl_ID.Text) = True Then

                If MsgBox("Confirma Exclusão do Vendedor : " & lbl_Pessoa_Autorizada.Text & "?",
                          MsgBoxStyle.Question + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub

                Loading_Inicia()

                Deleta_Dados("TBL_ENTIDADES_PESSOAS_AUTORIZADAS",
                                       "(CD_ENTIDADE = " & Val(ed_Vendedor.Text) & ") AND " &
                                       "(CD_ITEM = " & Val(ed_Item.Text) & ")")

                ' Keeps the grid selection on the row above the deleted one once
                ' Carrega_Grid_Itens reselects Linha_Atual.
                Linha_Atual -= 1

                ' Renumbers the entity's remaining items from 1 without gaps, so item numbers stay
                ' aligned with grid order.
                Atualiza_Item()

            Else

                If MsgBox("Cancelar Cadastro?",
                          MsgBoxStyle.Question + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub

            End If

            Carrega_Grid_Itens()
            ' Comando 2 closes TbVendedorItens, so the next Gravar opens a fresh recordset to
            ' append into instead of touching the deleted row.
            Novo(2)
            If txt_Pessoa_Autorizada.Enabled = True Then txt_Pessoa_Autorizada.Focus()

            st_Status.Text = "Pronto."

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs in order: field validation, a duplicate check for new rows, writing through
    ''' TbVendedorItens, then reloading the saved row with Localizar so the screen shows what the
    ''' view returns.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try

            If btn_Salvar.Enabled = False Then Exit Sub

            ' The TAB keystroke moves focus off the current control so its Validating handler runs
            ' and sets any error mark; the DoEvents below gives the keystroke time to be processed
            ' before the checks.
            SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            If IsNumeric(txt_Pessoa_Autorizada.Text) = False Then Provider_Erro(frm_Principal.ErrorProvider, txt_Pessoa_Autorizada, "Código da Pessoa Autorizada é Obrigatório.")
            ' txt_vlAutorizado is held numeric by its KeyPress filter and by Formata_Campos, which
            ' replaces non-numeric text with 0; so an empty field arrives here as 0 and gets this
            ' error.
            If CDbl(txt_vlAutorizado.Text) <= 0 Then Provider_Erro(frm_Principal.ErrorProvider, txt_vlAutorizado, "Valor Permitido deve ser Maior que Zero.")

            ' Any error mark left on this form's controls, including ones set by the Validating
            ' handlers, stops the save and moves focus to the first marked control.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then

                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub

            End If

            ' Only new rows are checked: the same authorized person cannot be linked twice to one
            ' entity. Editing an existing row skips this check.
            If IsNumeric(lbl_ID.Text) = False Then
                If Busca_Count("TBL_ENTIDADES_PESSOAS_AUTORIZADAS", "CD_ENTIDADE_AUTORIZADA = " & Val(txt_Pessoa_Autorizada.Text) & " AND " &
                                                                        "CD_ENTIDADE = " & Val(ed_Vendedor.Text)) > 0 Then

                    MsgBox("Já Existe um Vendedor Configurado com o Código Atual.", vbExclamation, My.Application.Info.Title)
                    Exit Sub

                End If
            End If

            Formata_Campos()

            'Grava Dados 

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Loading_Inicia()

            With TbVendedorItens

                Dim Sql As String

                ' State 0 means closed. The filter CD_ENTIDADE = 0 yields an updatable recordset
                ' with the table's columns to append into, opened with pessimistic locking.
                If .State = 0 Then
                    Sql = "SELECT * " &
                                "FROM DBO.TBL_ENTIDADES_PESSOAS_AUTORIZADAS " &
                                "WHERE (CD_ENTIDADE = 0)"

                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Sql = String.Empty

                End If

                ' New row: AddNew and record the creating user. Existing row: the assignments
                ' below overwrite the current row of the recordset Localizar opened.
                If IsNumeric(lbl_ID.Text) = False Then

                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario

                End If

                .Fields("CD_ITEM").Value = ed_Item.Text
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_ENTIDADE").Value = ed_Vendedor.Text
                .Fields("CD_ENTIDADE_AUTORIZADA").Value = txt_Pessoa_Autorizada.Text
                .Fields("VL_PERMITIDO").Value = CDbl(txt_vlAutorizado.Text)

                ' Notes that are empty or only spaces are stored as NULL rather than as blank
                ' text.
                If Trim(txt_OBS.Text) <> "" Then .Fields("DS_OBS").Value = txt_OBS.Text Else .Fields("DS_OBS").Value = DBNull.Value

                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                ' lbl_Foto holds a file path only after a camera capture. The whole file is read
                ' into a byte array: an upper bound of Length - 1 gives exactly Length elements,
                ' so a 20480-byte file fills Foto_Byte(0) to Foto_Byte(20479).
                If Trim(lbl_Foto.Text) <> "" Then

                    Dim Foto_Bin As New System.IO.FileStream(lbl_Foto.Text, IO.FileMode.Open, IO.FileAccess.Read)
                    Dim Foto_Byte(CInt(Foto_Bin.Length - 1)) As Byte

                    Foto_Bin.Read(Foto_Byte, 0, Foto_Byte.Length)

                    Foto_Bin.Close()

                    .Fields("IM_FOTO").Value = Foto_Byte

                Else
                    ' With no new file, a cleared picture writes NULL, while a picture loaded from
                    ' the database leaves IM_FOTO as it is.
                    If img_Foto.Image Is Nothing Then .Fields("IM_FOTO").Value = DBNull.Value
                End If

                ' Same rule as the photo: a path in lbl_Assinatura means a newly chosen file to
                ' store; otherwise the column is cleared only when the picture box is empty.
                If Trim(lbl_Assinatura.Text) <> "" Then

                    Dim Assinatura_Bin As New System.IO.FileStream(lbl_Assinatura.Text, IO.FileMode.Open, IO.FileAccess.Read)
                    Dim Assinatura_Byte(CInt(Assinatura_Bin.Length - 1)) As Byte

                    Assinatura_Bin.Read(Assinatura_Byte, 0, Assinatura_Byte.Length)

                    Assinatura_Bin.Close()

                    .Fields("IM_ASSINATURA").Value = Assinatura_Byte

                Else
                    If img_Assinatura.Image Is Nothing Then .Fields("IM_ASSINATURA").Value = DBNull.Value
                End If

                ' Update sends the row; if anything above throws, the Catch block cancels the
                ' pending edit.
                .Update()

            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' A new row receives its identity through Busca_Identity; both branches then reload by
            ' item number so view-only columns such as the login names appear.
            If IsNumeric(lbl_ID.Text) = False Then

                lbl_ID.Text = Busca_Identity("TBL_ENTIDADES_PESSOAS_AUTORIZADAS")

                Codigo_Pesquisado = CLng(ed_Item.Text)
                Localizar()

            Else
                Codigo_Pesquisado = CLng(ed_Item.Text)
                Localizar()

            End If

            Carrega_Grid_Itens()

            ' When X_Novo_Registro_Item is set, the Novo shortcut is sent so a blank entry opens
            ' right after each save.
            If X_Novo_Registro_Item = True Then SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' State 1 means open; CancelUpdate drops a half-made AddNew or edit so the recordset
            ' is not left in edit mode for the next save.
            If TbVendedorItens.State = 1 Then TbVendedorItens.CancelUpdate()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Codigo_Pesquisado is the item to load and ed_Vendedor the entity. It acts once: 0 means
    ''' nothing to load, and it is reset to 0 right after the query. When no row matches, the form
    ''' just returns to browse mode.
    ''' </summary>
    Private Sub Localizar()
        Try

            If Codigo_Pesquisado = 0 Then Exit Sub

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Loading_Inicia()

            With TbVendedorItens

                ' Closing first lets the recordset be reopened on this query whatever it held
                ' before, including the append query from Gravar.
                If .State = 1 Then .Close()

                Dim Sql As String = "SELECT * " &
                                              "FROM DBO.SEL_ENTIDADES_PESSOAS_AUTORIZADAS " &
                                              "WHERE (CD_ENTIDADE = " & Val(ed_Vendedor.Text) & ") AND " &
                                              "(CD_ITEM = " & Codigo_Pesquisado & ")"

                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                Codigo_Pesquisado = 0

                Sql = String.Empty

                ' CursorLocation 3 (client side), set in Load, makes RecordCount an exact count,
                ' so 0 reliably means not found.
                If .RecordCount <= 0 Then

                    Controla_Botoes(4)
                    Loading_Fim()
                    Exit Sub

                End If

                ' Each assignment below is skipped when its column is NULL or of the wrong kind,
                ' so the control keeps whatever Type_Cast left in it.
                If IsNumeric(.Fields("CD_ID").Value) = True Then lbl_ID.Text = .Fields("CD_ID").Value
                If IsNumeric(.Fields("CD_ITEM").Value) = True Then ed_Item.Text = .Fields("CD_ITEM").Value

                If IsNumeric(.Fields("CD_ENTIDADE_AUTORIZADA").Value) = True Then txt_Pessoa_Autorizada.Text = .Fields("CD_ENTIDADE_AUTORIZADA").Value
                If IsNumeric(.Fields("VL_PERMITIDO").Value) = True Then txt_vlAutorizado.Text = .Fields("VL_PERMITIDO").Value

                If IsDBNull(.Fields("DS_OBS").Value) = False Then txt_OBS.Text = .Fields("DS_OBS").Value

                If IsDate(.Fields("DT_CADASTRO").Value) = True Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) = True Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                ' The stored bytes are decoded through a MemoryStream that stays open, as
                ' Image.FromStream needs for as long as the image is in use.
                If IsDBNull(.Fields("IM_ASSINATURA").Value) = False Then
                    Dim Foto_Byte() As Byte = .Fields("IM_ASSINATURA").Value
                    Dim Foto_Stream As New System.IO.MemoryStream(Foto_Byte)

                    img_Assinatura.Image = Image.FromStream(Foto_Stream)
                Else
                    img_Assinatura.Image = Nothing
                End If

                If IsDBNull(.Fields("IM_FOTO").Value) = False Then
                    Dim Foto_Byte() As Byte = .Fields("IM_FOTO").Value
                    Dim Foto_Stream As New System.IO.MemoryStream(Foto_Byte)

                    img_Foto.Image = Image.FromStream(Foto_Stream)
                Else
                    img_Foto.Image = Nothing
                End If

                st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                If IsDBNull(.Fields("DS_LOGIN").Value) = False Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If IsDBNull(.Fields("DS_LOGINAT").Value) = False Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                If IsDBNull(.Fields("DS_ENTIDADE_AUTORIZADA").Value) = False Then lbl_Pessoa_Autorizada.Text = .Fields("DS_ENTIDADE_AUTORIZADA").Value

            End With

            ' Header and grid are refreshed and the form goes to browse mode, which also takes the
            ' change-history snapshot of the loaded values.
            Carrega_Dados_Cabecalho()
            Carrega_Grid_Itens()
            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 0 comes from the Novo key and from Load: it respects btn_Novo and offers to save an
    ''' entry in progress. Comando 2 comes from Excluir and closes TbVendedorItens. Both end by
    ''' resetting the controls and calling Controla_Botoes(1).
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try

            If frm_Detalhamento = "frm_PesqEntidades_Pessoas_Autorizadas" Then Exit Sub

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()
            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub
                ' A disabled btn_Editar means an entry or edit is in progress, so only then is the
                ' save prompt shown.
                If btn_Editar.Enabled = False AndAlso MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                    Gravar(0)
                    ' A save stopped by a field in error keeps the typed entry on screen.
                    If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then Exit Sub
                End If
            End If
            If Comando = 2 Then
                ' Closing the recordset makes the next Gravar open a fresh append recordset
                ' instead of editing the row loaded last.
                If TbVendedorItens.State = 1 Then TbVendedorItens.Close()
            End If

            Type_Cast(Me)
            Formata_Campos()
            Controla_Botoes(1)

            st_Status.Text = "Pronto."

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' In detail mode the entity comes from the search form's current grid row; otherwise it comes
    ''' from the open frm_Clientes, so that form must hold the entity being edited.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try

            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            If frm_Detalhamento = "frm_PesqEntidades_Pessoas_Autorizadas" Then
                ed_Vendedor.Text = frm_PesqEntidades_Pessoas_Autorizadas.dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                lbl_Entidade.Text = frm_PesqEntidades_Pessoas_Autorizadas.dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

            Else

                ed_Vendedor.Text = frm_Clientes.lbl_Cod.Text
                lbl_Entidade.Text = frm_Clientes.txt_Entidade.Text

            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' A non-numeric value becomes 0 before formatting, so CDbl in Gravar and in the value's
    ''' Validating handler always receives a number.
    ''' </summary>
    Private Sub Formata_Campos()
        Try

            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            If IsNumeric(txt_vlAutorizado.Text) = False Then txt_vlAutorizado.Text = 0
            txt_vlAutorizado.Text = Format(txt_vlAutorizado.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The view rows for the entity are loaded into a DataSet through a separate OleDbDataAdapter
    ''' built from the shared connection string and bound via a BindingSource. Ordering by CD_ITEM
    ''' makes the grid row index follow item order, which Linha_Atual relies on.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()
        Try

            Dim Sql As String
            Dim ds As DataSet = New DataSet

            Dim BS As BindingSource = New BindingSource

            Sql = "SELECT * " &
                  "FROM DBO.SEL_ENTIDADES_PESSOAS_AUTORIZADAS " &
                  "WHERE (CD_ENTIDADE = " & Val(ed_Vendedor.Text) & ") " &
                  "ORDER BY CD_ITEM"

            st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            Loading_Inicia()

            With ConexaoBd.CnBanco.ConnectionString

                Dim Data_Adapter As OleDbDataAdapter = New OleDbDataAdapter(Sql, .ToString())
                Data_Adapter.Fill(ds, "SEL_ENTIDADES_PESSOAS_AUTORIZADAS")

            End With

            BS.DataSource = ds
            BS.DataMember = ds.Tables("SEL_ENTIDADES_PESSOAS_AUTORIZADAS").TableName

            dgv_Detalhamento.DataSource = BS

            ' Linha_Atual must be below the row count; otherwise Rows() throws and the error is
            ' reported through Trata_Erros.
            If dgv_Detalhamento.RowCount = 0 Then

                st_Status.Text = "Nenhum Registro Localizado."

            ElseIf Linha_Atual > 0 Then

                dgv_Detalhamento.Rows(0).Selected = False
                dgv_Detalhamento.Rows(Linha_Atual).Selected = True

            End If

            Loading_Fim()

            Sql = String.Empty

            st_Status.Text = "Pronto."

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers the entity's items to 1, 2, 3... in their current order. Example: after item 3 is
    ''' deleted from 1,2,3,4,5, rows 4 and 5 become 3 and 4. Each UPDATE targets the old CD_ITEM of
    ''' the row being visited.
    ''' </summary>
    Private Sub Atualiza_Item()
        Try

            Dim Tb_Update As New ADODB.Recordset
            Dim sSql As String = ""
            Dim Lin As Integer

            With Tb_Update

                .ActiveConnection = ConexaoBd.CnBanco
                ' A client cursor holds its own copy of the rows, so the UPDATE statements run on
                ' the connection do not disturb the loop that walks them.
                .CursorLocation = 3

                sSql = "SELECT * FROM DBO.TBL_ENTIDADES_PESSOAS_AUTORIZADAS WHERE (CD_ENTIDADE = " & Val(ed_Vendedor.Text) & ") ORDER BY CD_ITEM"

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Tb_Update, sSql)

                sSql = String.Empty

                If .RecordCount > 0 Then

                    Lin = 1
                    .MoveFirst()

                    While .EOF = False

                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ENTIDADES_PESSOAS_AUTORIZADAS SET CD_ITEM = " & Lin &
                                                   " WHERE (CD_ENTIDADE = " & Val(ed_Vendedor.Text) & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")

                        Lin += 1
                        .MoveNext()

                    End While

                End If

                .Close()

            End With

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs in Shown before the first bind, so these columns must already exist in the grid;
    ''' turning off AutoGenerateColumns keeps the binding from adding every view column.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_ENTIDADE_AUTORIZADA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_ENTIDADE_AUTORIZADA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns("VL_PERMITIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.AutoGenerateColumns = False

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Releases the three recordsets and the camera graph before Libera_Form, so a preview still
    ''' open is stopped and its COM objects released when the form closes.
    ''' </summary>
    Private Sub frm_Entidades_Pessoas_Autorizadas_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try

            If TbVendedorItens.State = 1 Then TbVendedorItens.Close()
            TbVendedorItens = Nothing

            If TbVendedor_Total.State = 1 Then TbVendedor_Total.Close()
            TbVendedor_Total = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Fechar_Camera()

            Libera_Form(Me)

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Single dispatcher for the form's actions; each branch fires only when Shift is not held,
    ''' since a False Shift compares equal to 0. The toolbar buttons reach these branches through
    ''' SendKeys.
    ''' </summary>
    Private Sub frm_Entidades_Pessoas_Autorizadas_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            If e.KeyCode = Cd_Novo And e.Shift = 0 Then

                e.Handled = False

                ' Focus moves to the person code before Novo runs, so a field being left validates
                ' first.
                If txt_Pessoa_Autorizada.Enabled = True Then txt_Pessoa_Autorizada.Focus()
                Novo(0)

            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then

                e.Handled = False
                Gravar(0)

            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = 0 Then

                e.Handled = False
                Relatorio()

            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then

                e.Handled = False
                Alterar()

            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then

                e.Handled = False
                Excluir()

            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then

                e.Handled = False
                If txt_Pessoa_Autorizada.Enabled = True Then txt_Pessoa_Autorizada.Focus()
                Cancelar()

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then

                e.Handled = False
                Informacao_Tabelas(Me, "TBL_ENTIDADES_PESSOAS_AUTORIZADAS", "SEL_ENTIDADES_PESSOAS_AUTORIZADAS")

            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then

                e.Handled = False
                Me.Close()

            End If

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Entidades_Pessoas_Autorizadas_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try

            ' Enter_Tab handles Enter keys typed anywhere on the form.
            Enter_Tab(Me, e)

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' frm_Nome picks the mode. "CHAMOU_CADASTRO" with a positive code loads that item and returns
    ''' early, since Localizar refreshes header and grid itself. The search form's name sets detail
    ''' mode and loads the item from the search grid's current row.
    ''' </summary>
    Private Sub frm_Entidades_Pessoas_Autorizadas_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            Select Case frm_Nome

                Case "CHAMOU_CADASTRO"

                    frm_Detalhamento = frm_Nome

                    If Codigo_Pesquisado <= 0 Then Exit Select
                    Localizar()
                    Exit Sub

                Case "frm_PesqEntidades_Pessoas_Autorizadas"

                    frm_Detalhamento = "frm_PesqEntidades_Pessoas_Autorizadas"

            End Select

            Alinha_Header()
            Carrega_Dados_Cabecalho()
            Carrega_Grid_Itens()

            Select Case frm_Detalhamento

                Case "frm_PesqEntidades_Pessoas_Autorizadas"

                    Codigo_Pesquisado = frm_PesqEntidades_Pessoas_Autorizadas.dgv_Pesquisa.CurrentRow.Cells("CD_ITEM").Value
                    ' Novo and Alterar also test frm_Detalhamento, so detail mode stays read-only
                    ' even after Localizar's Controla_Botoes(4) sets these buttons again.
                    btn_Editar.Enabled = False
                    btn_Novo.Enabled = False
                    Localizar()

            End Select

            WindowState = FormWindowState.Maximized

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Permissions must be loaded before Novo(0), because Controla_Botoes reads TbPermissoes
    ''' fields. Client-side cursors (CursorLocation 3) are set before the recordsets are first
    ''' opened.
    ''' </summary>
    Private Sub frm_Entidades_Pessoas_Autorizadas_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            Dicas_BarraMenu(Me, bar_Menu)
            Get_Permissao_Usuario(TbPermissoes, Me)
            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)
            Cria_TxtFoco(Me)

            With TbVendedorItens

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = 3

            End With

            With TbVendedor_Total

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = 3

            End With

            Novo(0)

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only users with alter rights are asked; a disabled btn_Editar means unsaved work. Cancel
    ''' keeps the form open, Yes saves, and No clears error marks (disposing the form when the MDI
    ''' parent is closing). Afterwards any error mark left, for example from a refused save, keeps
    ''' the form open.
    ''' </summary>
    Private Sub frm_Entidades_Pessoas_Autorizadas_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try

            If TbPermissoes.Fields("X_Alterar").Value = True Then

                If btn_Editar.Enabled = False Then

                    Select Case MsgBox(Me.Text & " não salvo." & vbCr & "Salvar Registro?", vbQuestion + vbYesNoCancel + vbDefaultButton3, My.Application.Info.Title)

                        Case vbCancel : e.Cancel = True : Exit Sub
                        Case vbYes : Gravar(0)
                        Case vbNo : frm_Principal.ErrorProvider.Clear() : If e.CloseReason = CloseReason.MdiFormClosing Then Me.Dispose()

                    End Select

                End If

                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)

            End If

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Each toolbar button only sends its configured shortcut key through SendKeys, so the KeyDown
    ''' handler is the one place that performs the action and both paths behave alike.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Remembers the item and row index of the clicked line, then loads it; Localizar reloads the
    ''' grid and reselects that row.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try

            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub

            Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
            Linha_Atual = dgv_Detalhamento.CurrentRow.Index

            Localizar()

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' These handlers serve txt_Pessoa_Autorizada: ComFocus shows the hint on entry and SemFocus
    ''' runs on exit.
    ''' </summary>
    Private Sub txt_Vendedor_GotFocus(sender As Object, e As EventArgs) Handles txt_Pessoa_Autorizada.GotFocus
        ComFocus(txt_Pessoa_Autorizada, "Código do Vendedor.", 0)
    End Sub
    Private Sub txt_Vendedor_LostFocus(sender As Object, e As EventArgs) Handles txt_Pessoa_Autorizada.LostFocus
        SemFocus(txt_Pessoa_Autorizada, 1)
    End Sub
    Private Sub txt_Vendedor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Pessoa_Autorizada.KeyPress
        ' Numeros filters each typed character for the numeric person code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Empty text sets an error and clears the name. Text equal to txt_DescCampo skips the lookup.
    ''' Numeric text is looked up among TBL_ENTIDADES rows with X_CLIENTE = 1, narrowed by
    ''' Get_Filtro_Entidade_Filial. Any other text sets an error.
    ''' </summary>
    Private Sub txt_Vendedor_Validating(sender As Object, e As CancelEventArgs) Handles txt_Pessoa_Autorizada.Validating
        Try

            'Localiza Vendedor
            If txt_Pessoa_Autorizada.Text = "" Then

                Provider_Erro(frm_Principal.ErrorProvider, txt_Pessoa_Autorizada, "Código do Pessoa Autorizada é Obrigatório.")
                lbl_Pessoa_Autorizada.Text = ""

            ElseIf txt_Pessoa_Autorizada.Text <> txt_DescCampo Then

                If IsNumeric(txt_Pessoa_Autorizada.Text) = True Then

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                    Application.DoEvents()

                    Dim rs As New ADODB.Recordset
                    Dim sSql As String

                    With rs
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = 3
                        sSql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & Val(txt_Pessoa_Autorizada.Text) & " AND X_CLIENTE = 1" & Get_Filtro_Entidade_Filial(Me)

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs, sSql)
                        sSql = String.Empty

                        ' SE NÃO ENCONTROU NENHUM REGISTRO COM ESTE CÓDIGO, RETORNA MENSAGEM...
                        If .RecordCount = 0 Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Pessoa_Autorizada, "Nenhum Vendedor com este Código.")
                            ' Only an unknown code cancels validation and holds focus in the box;
                            ' the other error cases just leave a mark, which Gravar's
                            ' Verifica_ErrorProvider then catches.
                            e.Cancel = True
                        Else
                            lbl_Pessoa_Autorizada.Text = .Fields("DS_ENTIDADE").Value
                            ' An empty message clears the earlier error mark on the box.
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Pessoa_Autorizada, "")
                        End If

                        .Close()
                    End With

                    rs = Nothing

                Else

                    lbl_Pessoa_Autorizada.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Pessoa_Autorizada, "Código do Vendedor é Obrigatório.")

                End If

            End If

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Vendedor_Click(sender As Object, e As EventArgs) Handles btn_Pessoa_Autorizada.Click
        Try

            ' frm_Nome is set to this form's name before the search opens, so the search form can
            ' tell which form called it.
            frm_Nome = Me.Name
            frm_PesqEntidades.Text = "Pesquisa Pessoas"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_PrComissao_GotFocus(sender As Object, e As EventArgs) Handles txt_vlAutorizado.GotFocus
        ComFocus(txt_vlAutorizado, "Informa o Percentual de Comissão.", 0)
    End Sub
    Private Sub txt_PrComissao_LostFocus(sender As Object, e As EventArgs) Handles txt_vlAutorizado.LostFocus
        SemFocus(txt_vlAutorizado, 1)
    End Sub
    Private Sub txt_PrComissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_vlAutorizado.KeyPress
        ' NumerosD receives the current text along with the key, so it can decide on characters
        ' such as a second decimal separator.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    ''' <summary>
    ''' A value above 0 clears the error mark, but a zero or negative value sets none here; Gravar
    ''' sets that error. The text is reformatted either way.
    ''' </summary>
    Private Sub txt_PrComissao_Validating(sender As Object, e As CancelEventArgs) Handles txt_vlAutorizado.Validating
        Try

            If txt_vlAutorizado.Text <> txt_DescCampo Then
                If CDbl(txt_vlAutorizado.Text) > 0 Then Provider_Erro(frm_Principal.ErrorProvider, txt_vlAutorizado, "")
                Formata_Campos()
            End If

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frm_Clientes modally on the typed code using the "CHAMOU_CADASTRO" mode. Once it
    ''' closes, the code is validated again to refresh the name; the Cancel result of that call is
    ''' ignored.
    ''' </summary>
    Private Sub lkb_Vendedor_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lkb_Pessoa_Autorizada.LinkClicked
        frm_Nome = "CHAMOU_CADASTRO"
        frm_Chamou = Me.Name

        If IsNumeric(txt_Pessoa_Autorizada.Text) = True Then Codigo_Pesquisado = CLng(txt_Pessoa_Autorizada.Text)
        CentraMDIFilho_Modal(frm_Clientes, 0)

        If IsNumeric(txt_Pessoa_Autorizada.Text) = True Then
            Dim Valida As New CancelEventArgs
            txt_Vendedor_Validating(Me, Valida)
            txt_Pessoa_Autorizada.Focus()
        End If

    End Sub

    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        ComFocus(txt_OBS, "Observações Gerais.", 0)
    End Sub
    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        SemFocus(txt_OBS, 1)
    End Sub
    ''' <summary>
    ''' Enter without Ctrl in the notes offers to save; Ctrl+Enter skips the prompt.
    ''' </summary>
    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown
        If e.Modifiers <> Keys.Control Then
            If e.KeyCode = Keys.Enter Then
                If MsgBox("Confirma Gravar o Pessoa?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbYes Then Gravar(0)
            End If
        End If
    End Sub


#Region "Camera"

    ''' <summary>
    ''' Builds and starts the preview: fresh interfaces, capture builder tied to the graph, first
    ''' video device added, preview rendered, the window placed in img_Foto, the graph registered,
    ''' then Run. Any failing HRESULT throws and disables btn_Capturar.
    ''' </summary>
    Private Sub Captura_Video()
        Try
            Dim Filtro_Fonte As IBaseFilter = Nothing

            btn_Capturar.Enabled = True

            D = Convert.ToInt32("0X8000", 16)
            VideoWindow = Nothing
            MediaControl = Nothing
            MediaEventEx = Nothing
            GraphBuilder = Nothing
            CaptureGraphBuilder = Nothing
            WM_GRAPHNOTIFY = D + 1
            CurrentState = PlayState.Stopped

            Get_Interfaces()

            ' SetFiltergraph binds the capture builder to the graph; its HRESULT is checked after
            ' the status text changes.
            Dim hr As Integer = CaptureGraphBuilder.SetFiltergraph(GraphBuilder)

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Filtro de Captura Gráfica."
            Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            Filtro_Fonte = Busca_Camera()

            hr = GraphBuilder.AddFilter(Filtro_Fonte, "Video Capture")

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Filtro de Captura Gráfica."
            Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            ' Using the Preview pin category, RenderStream adds the filters the preview needs up
            ' to a renderer; Nothing means no intermediate filter and the default sink.
            hr = CaptureGraphBuilder.RenderStream(PinCategory.Preview, MediaType.Video, Filtro_Fonte, Nothing, Nothing)

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Renderização de Captura do Video."
            Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            ' After AddFilter the graph holds its own reference to the source filter, so this
            ' method's reference can be released here.
            Marshal.ReleaseComObject(Filtro_Fonte)

            Set_Video_Cam()

            rot = New DsROTEntry(GraphBuilder)

            hr = MediaControl.Run()

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Visualização do Video."
            Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            CurrentState = PlayState.Running

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' A single FilterGraph is created and cast to IGraphBuilder, IMediaControl, IVideoWindow and
    ''' IMediaEventEx; only the capture builder is a separate object.
    ''' </summary>
    Private Sub Get_Interfaces()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Buscando Interfaces de Vídeo."
            Application.DoEvents()

            GraphBuilder = CType(New FilterGraph(), IGraphBuilder)
            CaptureGraphBuilder = CType(New CaptureGraphBuilder2(), ICaptureGraphBuilder2)
            MediaControl = CType(GraphBuilder, IMediaControl)
            VideoWindow = CType(GraphBuilder, IVideoWindow)
            MediaEventEx = CType(GraphBuilder, IMediaEventEx)

            ' Graph events are announced by posting WM_GRAPHNOTIFY to the form's window.
            DsError.ThrowExceptionForHR(MediaEventEx.SetNotifyWindow(Me.Handle, WM_GRAPHNOTIFY, IntPtr.Zero))

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first device of the video input category as an IBaseFilter. On any failure it
    ''' shows the error, disables capture and returns Nothing.
    ''' </summary>
    Public Function Busca_Camera() As IBaseFilter
        Dim Filtro As IBaseFilter = Nothing
        Try

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Busca do Driver de Vídeo."
            Application.DoEvents()

            Dim Enum_Classe As ComTypes.IEnumMoniker = Nothing
            Dim Monikers(0) As ComTypes.IMoniker
            Dim Fonte As Object = Nothing

            Dim Enum_Dispositivos As ICreateDevEnum = CType(New CreateDevEnum(), ICreateDevEnum)
            Dim hr As Integer = Enum_Dispositivos.CreateClassEnumerator(FilterCategory.VideoInputDevice, Enum_Classe, CDef.None)

            frm_Principal.st_Status.Text = "Aguarde... Criando Marcador de Captura Gráfica."
            Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            Marshal.ReleaseComObject(Enum_Dispositivos)

            ' When the category has no devices, the enumerator comes back as Nothing rather than
            ' empty.
            If Enum_Classe Is Nothing Then
                Throw New ApplicationException("No video capture device was detected.\r\n\r\nThis sample requires a video capture device, such as a USB WebCam,\r\nto be installed and working properly.  The sample will now close.")
            End If

            ' Next returns 0 only when the one requested moniker was fetched; any other result
            ' means no device could be read.
            If Enum_Classe.Next(Monikers.Length, Monikers, IntPtr.Zero) = 0 Then
                Dim iid As Guid = GetType(IBaseFilter).GUID
                Monikers(0).BindToObject(Nothing, Nothing, iid, Fonte)
            Else
                Throw New ApplicationException("Habilite Captura/Acesso de Video!")
            End If

            Marshal.ReleaseComObject(Monikers(0))
            Marshal.ReleaseComObject(Enum_Classe)

            Filtro = CType(Fonte, IBaseFilter)

        Catch ex As Exception
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
        Return Filtro
    End Function

    ''' <summary>
    ''' The video window becomes a clipped child of img_Foto, is sized to it and is then shown, so
    ''' the preview draws inside that picture box.
    ''' </summary>
    Public Sub Set_Video_Cam()
        Try

            DsError.ThrowExceptionForHR(VideoWindow.put_Owner(img_Foto.Handle))
            DsError.ThrowExceptionForHR(VideoWindow.put_WindowStyle(WindowStyle.Child Or WindowStyle.ClipChildren))

            Redimensina_Video()

            DsError.ThrowExceptionForHR(VideoWindow.put_Visible(OABool.[True]))

        Catch ex As Exception
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Queued graph events are drained on their notify message, and every message is also passed on
    ''' to the video window, as its owner window must do.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try

            If m.Msg = WM_GRAPHNOTIFY Then HandleGraphEvent()

            If VideoWindow IsNot Nothing Then VideoWindow.NotifyOwnerMessage(m.HWnd, m.Msg, m.WParam.ToInt32(), m.LParam.ToInt32())

            MyBase.WndProc(m)

        Catch ex As Exception
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' GetEvent with a 0 timeout returns 0 while events are queued; each one's parameters are
    ''' freed, and the loop stops once the queue is empty.
    ''' </summary>
    Public Sub HandleGraphEvent()
        Try

            Dim Codigo_Evento As EventCode
            Dim Parametro1, Parametro2 As Integer

            If MediaEventEx Is Nothing Then Exit Sub

            While MediaEventEx.GetEvent(Codigo_Evento, Parametro1, Parametro2, 0) = 0
                DsError.ThrowExceptionForHR(MediaEventEx.FreeEventParams(Codigo_Evento, Parametro1, Parametro2))
            End While

        Catch ex As Exception
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the graph, removes the notify window, detaches the video window from img_Foto,
    ''' disposes the table entry and releases the COM objects. The inner Try ignores release errors,
    ''' such as when the camera was never started.
    ''' </summary>
    Public Sub Fechar_Camera()
        Try

            If MediaControl IsNot Nothing Then MediaControl.StopWhenReady()

            CurrentState = PlayState.Stopped

            If MediaEventEx IsNot Nothing Then MediaEventEx.SetNotifyWindow(IntPtr.Zero, WM_GRAPHNOTIFY, IntPtr.Zero)

            If VideoWindow IsNot Nothing Then
                VideoWindow.put_Visible(OABool.[False])
                VideoWindow.put_Owner(IntPtr.Zero)
            End If

            If rot IsNot Nothing Then
                rot.Dispose()
                rot = Nothing
            End If

            Try
                Marshal.ReleaseComObject(MediaControl)
                Marshal.ReleaseComObject(MediaEventEx)
                Marshal.ReleaseComObject(VideoWindow)
                Marshal.ReleaseComObject(GraphBuilder)
                Marshal.ReleaseComObject(CaptureGraphBuilder)

                MediaControl = Nothing
                MediaEventEx = Nothing
                VideoWindow = Nothing
                GraphBuilder = Nothing
                CaptureGraphBuilder = Nothing
            Catch ex As Exception
            End Try

        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Public Sub Set_Estado_Camera(ByVal showVideo As Boolean)
        Try

            If MediaControl Is Nothing Then
                frm_Principal.st_Status.Text = "Aguarde... Controle de Video está Desativado."
                Application.DoEvents()
                Exit Sub
            End If

            If showVideo = True Then
                If CurrentState <> PlayState.Running Then
                    frm_Principal.st_Status.Text = "Aguarde... Iniciando Visualização de Vídeo."
                    Application.DoEvents()
                    MediaControl.Run()
                    CurrentState = PlayState.Running
                End If
            Else
                frm_Principal.st_Status.Text = "Aguarde... Parando Visualização de Vídeo."
                Application.DoEvents()
                MediaControl.StopWhenReady()
                CurrentState = PlayState.Stopped
            End If

        Catch ex As Exception
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Public Sub Redimensina_Video()
        Try

            ' The video fills img_Foto from its top left corner, using its full width and client
            ' height.
            If VideoWindow IsNot Nothing Then VideoWindow.SetWindowPosition(0, 0, img_Foto.Width, img_Foto.ClientSize.Height)

        Catch ex As Exception
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Capture is enabled only when the preview actually reached Running.
    ''' </summary>
    Private Sub btn_Ativar_Click(sender As Object, e As EventArgs) Handles btn_Ativar.Click
        Captura_Video()
        If CurrentState = PlayState.Running Then btn_Capturar.Enabled = True
    End Sub

    ''' <summary>
    ''' Pausing holds the frame, then the pixels shown at img_Foto's screen position are copied, so
    ''' anything on screen over that area is captured as well. The JPEG is saved under a fixed name
    ''' in the application folder, which replaces earlier captures, and its path goes to lbl_Foto
    ''' for Gravar.
    ''' </summary>
    Private Sub btn_Capturar_Click(sender As Object, e As EventArgs) Handles btn_Capturar.Click
        Try
            MediaControl.Pause()
            btn_Capturar.Enabled = False

            Dim Foto_PictureBox As PictureBox = New PictureBox()

            ' Create a Bitmap and draw the video panel's image into it.
            Dim Foto_Bitmap As New Bitmap(img_Foto.Width, img_Foto.Height)

            Using g As Graphics = Graphics.FromImage(Foto_Bitmap)
                Dim Ponto As Point = img_Foto.PointToScreen(New Point(0, 0))
                g.CopyFromScreen(Ponto.X, Ponto.Y, 0, 0, Foto_Bitmap.Size)
            End Using

            ' Add the image to the image panel.
            Foto_PictureBox.Image = Foto_Bitmap
            img_Foto.Image = Foto_Bitmap

            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Imagem_Cam.jpg") = True Then _
                System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Imagem_Cam.jpg")

            Foto_PictureBox.Image.Save(My.Application.Info.DirectoryPath & "\Imagem_Cam.jpg", Imaging.ImageFormat.Jpeg)
            lbl_Foto.Text = My.Application.Info.DirectoryPath & "\Imagem_Cam.jpg"
            Fechar_Camera()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Clearing both the path and the picture makes the next Gravar store NULL in IM_ASSINATURA.
    ''' </summary>
    Private Sub btn_Apagar_Assinatura_Click(sender As Object, e As EventArgs) Handles btn_Apagar_Assinatura.Click
        lbl_Assinatura.Text = ""
        img_Assinatura.Image = Nothing
    End Sub

    Private Sub btn_Localizar_Assinatura_Click(sender As Object, e As EventArgs) Handles btn_Localizar_Assinatura.Click
        Carrega_Foto()
    End Sub

    ''' <summary>
    ''' A chosen JPEG's path goes to lbl_Assinatura for Gravar to read and the image is shown;
    ''' cancelling the dialog leaves both untouched.
    ''' </summary>
    Private Sub Carrega_Foto()
        Dim X_Foto As String = ""
        Try
            Dim dlg As OpenFileDialog = New OpenFileDialog()
            dlg.Filter = "All Bitmap files|*.jpg"
            Dim X_Filtro = dlg.Filter
            dlg.Title = "Abrir Arq. Jpeg"

            If dlg.ShowDialog() = DialogResult.OK Then
                X_Foto = dlg.FileName
                lbl_Assinatura.Text = X_Foto
            Else
                Exit Sub
            End If

            img_Assinatura.Image = Image.FromFile(X_Foto)
        Catch ex As Exception : Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Clearing both the path and the picture makes the next Gravar store NULL in IM_FOTO.
    ''' </summary>
    Private Sub btn_Apagar_Click(sender As Object, e As EventArgs) Handles btn_Apagar.Click
        lbl_Foto.Text = ""
        img_Foto.Image = Nothing
    End Sub
End Class
