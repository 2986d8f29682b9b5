' Attaches files to the current record of another form by storing them as binary rows of
' TBL_BIBLIOTECA_DOCUMENTOS, and can also take the file as a webcam snapshot through DirectShow.
' The menu buttons resend their shortcut keys, so frm_Importar_Arquivos_KeyDown is the one
' dispatcher to Novo, Gravar, Localizar, Alterar, Excluir, Cancelar and Relatorio. Those actions
' end in Controla_Botoes, and the resulting state of btn_Editar and btn_Salvar also serves as the
' form's "edit pending" flag. Caminho_Arquivo is the shared state: the file dialog, the snapshot
' or Localizar set it, and Gravar reads the bytes from it. The camera path runs Captura_Video,
' Get_Interfaces, Busca_Camera and Set_Video_Cam in that order, and Fechar_Camera tears the graph
' down before each new preview and on close.
Imports ADODB
Imports System
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports DirectShowLib
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Management

''' <summary>
''' The caller must set the global frm_Chamou before this form loads, because Load copies it into
''' frm_Arquivo. That value then decides which calling form's code is saved as CD_REFERENCIA and
''' which files are counted.
''' </summary>
Public Class frm_Importar_Arquivos
    ''' <summary>
    ''' Holds the record being edited. Localizar opens it on the SEL_ view for one code. Gravar
    ''' opens it on the CD_ARQUIVO = 0 selection only when it is closed. Novo(2) closes it, so the
    ''' next save starts from a fresh open.
    ''' </summary>
    Private TbArquivos As New ADODB.Recordset
    ''' <summary>
    ''' Filled by Get_Permissao_Usuario at Load. Its X_INCLUIR, X_ALTERAR and X_EXCLUIR fields
    ''' decide every button state and every save prompt, so it must be open before any handler that
    ''' reads Fields runs.
    ''' </summary>
    Private TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' Name of the form that opened this one. It is stored in DS_FORM and compared with literal
    ''' form names in Gravar, Get_Numero_Documentos and btn_Capturar_Click. A name missing from a
    ''' list gets no CD_REFERENCIA there and no document count.
    ''' </summary>
    Private frm_Arquivo As String
    ''' <summary>
    ''' Full path of the file whose bytes Gravar stores. It is set by btn_Buscar_Click,
    ''' btn_Capturar_Click and Localizar, cleared by Controla_Botoes(1), and opened by
    ''' lk_Arquivo_LinkClicked.
    ''' </summary>
    Private Caminho_Arquivo As String
    ''' <summary>
    ''' Only Captura_Video, Fechar_Camera and Set_Estado_Camera change this. btn_Ativar_Click reads
    ''' it to decide whether a snapshot may be taken.
    ''' </summary>
    Private CurrentState As PlayState = PlayState.Stopped
    ''' <summary>
    ''' Parsed from hex, so D is 32768 and WM_GRAPHNOTIFY below becomes 32769. Captura_Video
    ''' recomputes both before each new graph.
    ''' </summary>
    Private D As Integer = Convert.ToInt32("0X8000", 16)
    ''' <summary>
    ''' VideoWindow, MediaControl and MediaEventEx are all casts of the GraphBuilder object made in
    ''' Get_Interfaces. They stay Nothing until a preview starts and are set back to Nothing by
    ''' Fechar_Camera, which is why WndProc, HandleGraphEvent and Set_Estado_Camera test them before
    ''' use.
    ''' </summary>
    Private VideoWindow As IVideoWindow = Nothing
    Private MediaControl As IMediaControl = Nothing
    Private MediaEventEx As IMediaEventEx = Nothing
    Private GraphBuilder As IGraphBuilder = Nothing
    Private CaptureGraphBuilder As ICaptureGraphBuilder2 = Nothing
    ''' <summary>
    ''' The message number the graph posts to this form. WndProc compares every incoming message
    ''' with it, so it must keep the same value while a graph is attached.
    ''' </summary>
    Private WM_GRAPHNOTIFY As Integer = D + 1
    ''' <summary>
    ''' Running Object Table entry for the graph. It is created after rendering and disposed in
    ''' Fechar_Camera before the interfaces are released.
    ''' </summary>
    Private rot As DsROTEntry = Nothing

    ''' <summary>
    ''' Takes the menu icons by fixed position from frm_Principal.img_Menus. Images 0 to 9 must
    ''' therefore stay in the order Novo, Editar, Excluir, Pesquisar, Imprimir, Salvar, Cancelar,
    ''' Ajuda, Informacao, Sair.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            '*********** Adiciona os ICones ao Menu do Formulario ***************************
            bar_Menu.ImageList = frm_Principal.img_Menus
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
            '********************************************************************************

        Catch ex As Exception
            ' Every handler in this form catches locally and passes the message plus the current
            ' method name to Trata_Erros. The exception stops here and does not propagate to the
            ' caller.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets fields and buttons for a mode: 1 is a new record, 3 is edit, and 4 is browse after a
    ''' save, cancel, delete or load. Any other value only changes the status text.
    ''' Habilita_Campo(1, Me) is used for editable modes and Habilita_Campo(2, Me) otherwise.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status bar repaint before the work starts. The same pattern
            ' appears before each slow step in this form.
            System.Windows.Forms.Application.DoEvents()

            ' With all three rights false the Comando is ignored. For example, a user with no
            ' rights who presses Novo still gets Habilita_Campo(2) and no save, edit or delete
            ' button.
            If CBool(TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False) Then

                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

            Else

                Select Case Comando

                    ' In new mode btn_Excluir stays enabled, so Excluir can act as "drop this
                    ' entry". Because lbl_Cod is not numeric yet, it asks "Cancelar Cadastro?"
                    ' instead of deleting.
                    Case 1 'Novo

                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        ' Disabling btn_Editar marks an edit as pending. Relatorio, Novo,
                        ' FormClosing and the search key all test btn_Editar.Enabled = False
                        ' before offering to save.
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        ' Snapshots are allowed only after btn_Ativar has started a preview.
                        btn_Capturar.Enabled = False

                        ' Clearing the path makes Gravar refuse a new record until a file is
                        ' chosen or captured.
                        Caminho_Arquivo = ""
                        lk_Arquivo.Text = ""

                        ' Field errors left from the previous record are cleared here, so they do
                        ' not block the next Gravar through Verifica_ErrorProvider.
                        frm_Principal.ErrorProvider.Clear()

                    ' Without X_ALTERAR nothing changes in this branch. Alterar only gets here
                    ' while btn_Editar is enabled, and case 4 enables that button only for users
                    ' with X_ALTERAR.
                    Case 3 'Alterar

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
                            btn_Capturar.Enabled = False
                        End If

                    ' Returns to browse state. An enabled btn_Editar afterwards tells the other
                    ' handlers that no unsaved edit is pending.
                    Case 4 'Gravar/Cancelar/Excluir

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

                End Select

            End If

            'Status Bar
            frm_Principal.st_Status.Text = "Pronto."
            '*********************************************************************************
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prints only the current record. An unsaved new record is saved first, and if lbl_Cod is
    ''' still not numeric afterwards (validation stopped Gravar), nothing is printed. An existing
    ''' record with a pending edit is saved only if the user agrees.
    ''' </summary>
    Private Sub Relatorio()
        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            System.Windows.Forms.Application.DoEvents()

            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' The filter uses the current code. For example, code 42 gives
            ' {SEL_BIBLIOTECA_DOCUMENTOS.CD_ARQUIVO} = 42, and it is set before Centra_Relatorio
            ' is called.
            Ds_Formula_Relatorio = "{SEL_BIBLIOTECA_DOCUMENTOS.CD_ARQUIVO} = " & lbl_Cod.Text
            Call Centra_Relatorio("rel_Biblioteca_Documentos.lay", "BIBLIOTECA DE ARQUIVOS.", "Relatório de Arquivos Importados", False, 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The btn_Editar guard means the edit shortcut has no effect while the button is disabled, for
    ''' example in new mode or when a change is already pending.
    ''' </summary>
    Private Sub Alterar()
        Try
            If btn_Editar.Enabled = False Then Exit Sub

            Call Controla_Botoes(3)

            If txt_Arquivo.Enabled = True Then txt_Arquivo.Focus()

            'Status Bar
            frm_Principal.st_Status.Text = "Pronto."
            '*********************************************************************************
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reverts by reloading. A saved record is fetched again through Localizar; an unsaved one is
    ''' cleared by Type_Cast and left in new mode.
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(lbl_Cod.Text) Then
                ' Localizar reads Codigo_Pesquisado and then zeroes it, so the code has to be set
                ' right before the call.
                Codigo_Pesquisado = lbl_Cod.Text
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
    ''' For a saved record, asks for confirmation and then deletes it by code. For an unsaved one,
    ''' only asks to drop the entry. Both confirmed paths end in Novo(2).
    ''' </summary>
    Private Sub Excluir()
        Try
            If btn_Excluir.Enabled = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            System.Windows.Forms.Application.DoEvents()

            If IsNumeric(lbl_Cod.Text) Then
                ' DefaultButton2 makes No the default button, so pressing Enter on the prompt does
                ' not delete.
                If MsgBox("Confirma Exclusão do Arquivo : " & txt_Arquivo.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
                CnBanco.Execute("DELETE FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS WHERE (CD_ARQUIVO = " & lbl_Cod.Text & ")")
                ' The caller's file count drops after a delete, so ed_NrItens is recomputed.
                Call Get_Numero_Documentos()
            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            End If

            ' Novo(2) skips the save prompt and closes TbArquivos. The removed row is therefore
            ' not left as the current row for the next Gravar.
            Call Novo(2)

            If txt_Arquivo.Enabled = True Then txt_Arquivo.Focus()

            'Status Bar
            frm_Principal.st_Status.Text = "Pronto."
            '*********************************************************************************
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the form, then writes it into TbArquivos with the whole file in IM_ARQUIVO.
    ''' Comando 0 returns the buttons to browse state afterwards; any other value leaves them as
    ''' they are. Every refusal returns silently, so callers detect failure by lbl_Cod still not
    ''' being numeric or btn_Salvar still being enabled.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try
            If btn_Salvar.Enabled = False Then Exit Sub

            ' The TAB moves focus off the current control so its Validating handler runs. The
            ' DoEvents below lets that keystroke be processed before the checks read the error
            ' provider.
            SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            System.Windows.Forms.Application.DoEvents()

            ' Missing name or folder errors are only flagged here, and Verifica_ErrorProvider
            ' below decides whether to stop. A missing or nonexistent path stops at once with a
            ' message.
            If Trim(txt_Arquivo.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Arquivo, "Nome do Arquivo é Obrigatório.")
            If Not IsNumeric(txt_Pasta.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pasta, "Código da Pasta do Documento é Obrigatório.")
            If Trim(Caminho_Arquivo) = "" Then
                MsgBox("O Caminho do Arquivo é Obrigatório.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            ElseIf Not IO.File.Exists(Caminho_Arquivo) Then
                MsgBox("Arquivo não foi Encontrado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' Removes brackets, parentheses, dots, colons and hyphens from the name. For example,
            ' "Foto (1).v2" becomes "Foto 1v2". Localizar later uses this name plus the extension
            ' as a file name.
            txt_Arquivo.Text = Replace(txt_Arquivo.Text, "[", "")
            txt_Arquivo.Text = Replace(txt_Arquivo.Text, "]", "")
            txt_Arquivo.Text = Replace(txt_Arquivo.Text, ")", "")
            txt_Arquivo.Text = Replace(txt_Arquivo.Text, "(", "")
            txt_Arquivo.Text = Replace(txt_Arquivo.Text, ".", "")
            txt_Arquivo.Text = Replace(txt_Arquivo.Text, ":", "")
            txt_Arquivo.Text = Replace(txt_Arquivo.Text, "-", "")

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            System.Windows.Forms.Application.DoEvents()

            Call Loading_Inicia()

            With TbArquivos

                ' State 0 is ADO's closed state. A first save opens the CD_ARQUIVO = 0 selection
                ' to get an updatable recordset. After Localizar the recordset is already open on
                ' the loaded row, which is then updated in place.
                If .State = 0 Then
                    .Open("SELECT * FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS WHERE (CD_ARQUIVO = 0)", , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                End If

                ' A non-numeric lbl_Cod means an insert, so a row is added and the creator is
                ' written once. The updater and all the other fields are written on both insert
                ' and update.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("DS_ARQUIVO").Value = txt_Arquivo.Text
                ' Takes the extension from the last five or four characters. "doc.xlsx" yields
                ' ".xlsx" from Right 5, and "foto.jpg" yields ".jpg" from Right 4. Extensions of
                ' any other length leave DS_EXTENSAO_ARQUIVO unset.
                If Mid(Microsoft.VisualBasic.Right(Caminho_Arquivo, 5), 1, 1) = "." Then
                    .Fields("DS_EXTENSAO_ARQUIVO").Value = Microsoft.VisualBasic.Right(Caminho_Arquivo, 5)
                ElseIf Mid(Microsoft.VisualBasic.Right(Caminho_Arquivo, 4), 1, 1) = "." Then
                    .Fields("DS_EXTENSAO_ARQUIVO").Value = Microsoft.VisualBasic.Right(Caminho_Arquivo, 4)
                End If
                .Fields("DS_FORM").Value = frm_Arquivo
                .Fields("CD_PASTA").Value = txt_Pasta.Text
                If txt_OBS.Text <> "" Then .Fields("DS_OBS").Value = txt_OBS.Text Else .Fields("DS_OBS").Value = DBNull.Value
                ' CD_REFERENCIA links the file to the calling form's current record.
                ' frm_Ordem_Servico supplies its txt_Codigo, while the other forms supply lbl_Cod.
                Select Case frm_Arquivo
                    Case "frm_Orcamentos"
                        .Fields("CD_REFERENCIA").Value = frm_Orcamentos.lbl_Cod.Text
                    Case "frm_Orcamentos_Balcao"
                        .Fields("CD_REFERENCIA").Value = frm_Orcamentos_Balcao.lbl_Cod.Text
                    Case "frm_Clientes"
                        .Fields("CD_REFERENCIA").Value = frm_Clientes.lbl_Cod.Text
                    Case "frm_Notas_Faturamento"
                        .Fields("CD_REFERENCIA").Value = frm_Notas_Faturamento.lbl_Cod.Text
                    Case "frm_Outras_Notas"
                        .Fields("CD_REFERENCIA").Value = frm_Outras_Notas.lbl_Cod.Text
                    Case "frm_Ordem_Servico"
                        .Fields("CD_REFERENCIA").Value = frm_Ordem_Servico.txt_Codigo.Text
                    Case "frm_Pre_Venda"
                        .Fields("CD_REFERENCIA").Value = frm_Pre_Venda.lbl_Cod.Text
                End Select

                If Trim(Caminho_Arquivo) <> "" Then
                    ' Reads the whole file into a byte array sized from its length, then stores it
                    ' in IM_ARQUIVO. For example, a 2048-byte file fills indices 0 to 2047.
                    Dim Stream As New FileStream(Caminho_Arquivo, FileMode.Open, FileAccess.Read)
                    Dim Imagem(Stream.Length - 1) As Byte
                    Stream.Read(Imagem, 0, Imagem.Length)
                    Stream.Close()
                    .Fields("IM_ARQUIVO").Value = Imagem
                End If

                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                ' Update is the only point where the row reaches the database. Everything before
                ' it only changes the recordset buffer.
                .Update()
            End With

            'Status Bar
            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            '*********************************************************************************
            If Comando = 0 Then Call Controla_Botoes(4)

            ' lbl_Cod is still non-numeric only after an insert. Reading the new identity back
            ' through Busca_Identity makes later saves update this row instead of adding another,
            ' and the count is refreshed.
            If Not IsNumeric(lbl_Cod.Text) Then
                lbl_Cod.Text = Busca_Identity("DBO.TBL_BIBLIOTECA_DOCUMENTOS")
                Call Get_Numero_Documentos()
            End If

            'Status Bar
            frm_Principal.st_Status.Text = "Pronto."
            '*********************************************************************************
        Catch ex As Exception 'Erro Capturado na Camada Interface(PDV)
            ' On failure the pending changes in the open recordset are cancelled before the error
            ' is reported.
            If TbArquivos.State = 1 Then TbArquivos.CancelUpdate()
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the record whose code is in the global Codigo_Pesquisado from the SEL_ view and fills
    ''' the fields. It writes the stored bytes to a file under the application's Arquivos folder,
    ''' previews the file when it decodes as an image, and ends in browse state. A zero code or a
    ''' missing row returns early.
    ''' </summary>
    Private Sub Localizar()
        Try
            ' Zero means no record was chosen, for example when the search form closed without a
            ' selection.
            If Codigo_Pesquisado = 0 Then Exit Sub

            Call Type_Cast(Me)

            'Status Bar
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            System.Windows.Forms.Application.DoEvents()
            '*********************************************************************************

            Call Loading_Inicia()

            With TbArquivos
                If .State = 1 Then .Close()
                .Open("SELECT *  FROM DBO.SEL_BIBLIOTECA_DOCUMENTOS WHERE (CD_ARQUIVO = " & Codigo_Pesquisado & ")", , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                ' Resetting right after opening stops a later Localizar call from reloading this
                ' record by accident.
                Codigo_Pesquisado = 0

                ' RecordCount is reliable here because Load sets a client-side cursor on
                ' TbArquivos.
                If .RecordCount <= 0 Then
                    Call Loading_Fim()
                    Exit Sub
                End If

                'Possiveis Origens de Erro nos Campos de Sistema
                If IsNumeric(.Fields("CD_ARQUIVO").Value) Then lbl_Cod.Text = .Fields("CD_ARQUIVO").Value
                If IsNumeric(.Fields("CD_PASTA").Value) Then txt_Pasta.Text = .Fields("CD_PASTA").Value
                If Not IsDBNull(.Fields("DS_ARQUIVO").Value) Then txt_Arquivo.Text = .Fields("DS_ARQUIVO").Value
                If Not IsDBNull(.Fields("DS_OBS").Value) Then txt_OBS.Text = .Fields("DS_OBS").Value
                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                ' A null IM_ARQUIVO means nothing to write or show, so the preview is cleared.
                If Not IsDBNull(.Fields("IM_ARQUIVO").Value) Then

                    Dim Img() As Byte = .Fields("IM_ARQUIVO").Value

                    Dim ms As MemoryStream

                    ms = New MemoryStream(Img)

                    If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\" & "Arquivos") Then System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\" & "Arquivos")

                    ' The copy is named DS_ARQUIVO plus DS_EXTENSAO_ARQUIVO, so "Contrato" and
                    ' ".pdf" give Arquivos\Contrato.pdf. CreateText followed by Close empties any
                    ' older file of that name before the bytes are written.
                    File.CreateText(My.Application.Info.DirectoryPath & "\" & "Arquivos\" & .Fields("DS_ARQUIVO").Value & .Fields("DS_EXTENSAO_ARQUIVO").Value).Close()
                    Dim fs As New FileStream(My.Application.Info.DirectoryPath & "\" & "Arquivos\" & .Fields("DS_ARQUIVO").Value & .Fields("DS_EXTENSAO_ARQUIVO").Value, FileMode.OpenOrCreate, FileAccess.Write)
                    fs.Write(Img, 0, ms.Length)
                    fs.Close()

                    ' The link and Caminho_Arquivo both point at this local copy. Clicking the
                    ' link opens it, and a later Gravar re-reads the same bytes from it.
                    lk_Arquivo.Text = .Fields("DS_ARQUIVO").Value & .Fields("DS_EXTENSAO_ARQUIVO").Value
                    Caminho_Arquivo = My.Application.Info.DirectoryPath & "\" & "Arquivos\" & .Fields("DS_ARQUIVO").Value & .Fields("DS_EXTENSAO_ARQUIVO").Value

                    ' Files that are not images fail to decode. The empty catch absorbs that
                    ' failure so the rest of the load still completes.
                    Try
                        pic_Imagem.Image = Image.FromStream(ms)
                    Catch ex As Exception
                    End Try

                Else
                    pic_Imagem.Image = Nothing
                End If

                'Status Bar
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                System.Windows.Forms.Application.DoEvents()
                '*********************************************************************************
                'Possiveis Origens de Erro no Relacionamento
                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                If Not IsDBNull(.Fields("DS_PASTA").Value) Then lbl_Pasta.Text = .Fields("DS_PASTA").Value
            End With

            'Reinicio meu indice de Mudanças.  
            If Not Me.ActiveControl Is Nothing Then txt_DescCampo = Me.ActiveControl.Text
            ' The line above stores the active control's text as txt_DescCampo, the baseline the
            ' Validating handlers compare against. Browse state follows.
            Call Controla_Botoes(4)

            'Status Bar
            frm_Principal.st_Status.Text = "Pronto."
            '*********************************************************************************
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the form into new mode. Comando 0 is the user action: it requires btn_Novo to be
    ''' enabled and offers to save a pending edit. Comando 2 comes from Excluir and skips both.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try
            'Status Bar
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            System.Windows.Forms.Application.DoEvents()
            '*********************************************************************************
            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Gravar(0)
                End If
            End If

            ' After a delete the open recordset still holds the removed row. Closing it makes the
            ' next Gravar reopen the empty selection.
            If Comando = 2 Then If TbArquivos.State = 1 Then TbArquivos.Close()

            Call Type_Cast(Me)
            'Carrega Layout Padrao de Campos.
            Call Controla_Botoes(1)
            'Status Bar
            frm_Principal.st_Status.Text = "Pronto."
            '*********************************************************************************
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows in ed_NrItens how many files match this form's DS_FORM and the caller's current code.
    ''' For frm_Clientes with code 15 the condition is DS_FORM = 'frm_Clientes' AND CD_REFERENCIA =
    ''' 15. Callers not listed leave the count unchanged.
    ''' </summary>
    Private Sub Get_Numero_Documentos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando Número de Documentos."
            System.Windows.Forms.Application.DoEvents()

            Select Case frm_Arquivo
                Case "frm_Orcamentos"
                    ed_NrItens.Text = Busca_Count("TBL_BIBLIOTECA_DOCUMENTOS", "DS_FORM = '" & frm_Arquivo & "' AND CD_REFERENCIA = " & frm_Orcamentos.lbl_Cod.Text)
                Case "frm_Orcamentos_Balcao"
                    ed_NrItens.Text = Busca_Count("TBL_BIBLIOTECA_DOCUMENTOS", "DS_FORM = '" & frm_Arquivo & "' AND CD_REFERENCIA = " & frm_Orcamentos_Balcao.lbl_Cod.Text)
                Case "frm_Clientes"
                    ed_NrItens.Text = Busca_Count("TBL_BIBLIOTECA_DOCUMENTOS", "DS_FORM = '" & frm_Arquivo & "' AND CD_REFERENCIA = " & frm_Clientes.lbl_Cod.Text)
                Case "frm_Notas_Faturamento"
                    ed_NrItens.Text = Busca_Count("TBL_BIBLIOTECA_DOCUMENTOS", "DS_FORM = '" & frm_Arquivo & "' AND CD_REFERENCIA = " & frm_Notas_Faturamento.lbl_Cod.Text)
                Case "frm_Outras_Notas"
                    ed_NrItens.Text = Busca_Count("TBL_BIBLIOTECA_DOCUMENTOS", "DS_FORM = '" & frm_Arquivo & "' AND CD_REFERENCIA = " & frm_Outras_Notas.lbl_Cod.Text)
                Case "frm_Ordem_Servico"
                    ed_NrItens.Text = Busca_Count("TBL_BIBLIOTECA_DOCUMENTOS", "DS_FORM = '" & frm_Arquivo & "' AND CD_REFERENCIA = " & frm_Ordem_Servico.txt_Codigo.Text)
                Case "frm_Pre_Venda"
                    ed_NrItens.Text = Busca_Count("TBL_BIBLIOTECA_DOCUMENTOS", "DS_FORM = '" & frm_Arquivo & "' AND CD_REFERENCIA = " & frm_Pre_Venda.lbl_Cod.Text)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and runs a preview graph. It tears down any earlier graph, creates the interfaces,
    ''' adds the first video input device, renders its preview pin into pic_Imagem, and runs the
    ''' graph. Each HRESULT goes through DsError.ThrowExceptionForHR, so a failing step jumps to the
    ''' catch, which re-enables btn_Ativar and leaves CurrentState as it was.
    ''' </summary>
    Private Sub Captura_Video()
        Dim cam As IBaseFilter = Nothing
        Try
            btn_Ativar.Enabled = False
            btn_Capturar.Enabled = True
            ' Releasing any previous graph first means a second click on Ativar does not leave two
            ' graphs attached to the form.
            Call Fechar_Camera()
            D = Convert.ToInt32("0X8000", 16)
            VideoWindow = Nothing
            MediaControl = Nothing
            MediaEventEx = Nothing
            GraphBuilder = Nothing
            CaptureGraphBuilder = Nothing
            WM_GRAPHNOTIFY = D + 1
            Call Get_Interfaces()

            ' The capture builder must be bound to this graph before RenderStream, so the renderer
            ' filters it adds end up in the same graph.
            Dim hr As Integer = CaptureGraphBuilder.SetFiltergraph(GraphBuilder)

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Filtro de Captura Gráfica."
            System.Windows.Forms.Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            cam = Busca_Camera()

            hr = GraphBuilder.AddFilter(cam, "Video Capture")

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Filtro de Captura Gráfica."
            System.Windows.Forms.Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            ' Connects the camera's preview pin to a video renderer. The Nothing intermediate and
            ' sink filters let the builder pick the default renderer.
            hr = CaptureGraphBuilder.RenderStream(PinCategory.Preview, MediaType.Video, cam, Nothing, Nothing)

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Renderização de Captura do Video."
            System.Windows.Forms.Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            ' After AddFilter the graph holds its own reference, so the local one is released.
            ' Setting cam to Nothing keeps the catch from releasing it a second time.
            Marshal.ReleaseComObject(cam)
            cam = Nothing

            ' The video window is configured only after RenderStream, because the window interface
            ' needs a renderer in the graph.
            Call Set_Video_Cam()

            rot = New DsROTEntry(GraphBuilder)

            hr = MediaControl.Run()

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Visualização do Video."
            System.Windows.Forms.Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            ' CurrentState becomes Running only here. btn_Ativar_Click reads it to enable
            ' btn_Capturar.
            CurrentState = PlayState.Running

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            If cam IsNot Nothing Then Marshal.ReleaseComObject(cam)
            btn_Ativar.Enabled = True
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the graph and capture builder. Control, window and event interfaces are all taken
    ''' from the same graph object. Graph events are posted to this form's window as
    ''' WM_GRAPHNOTIFY.
    ''' </summary>
    Private Sub Get_Interfaces()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando Interfaces de Vídeo."
            System.Windows.Forms.Application.DoEvents()

            GraphBuilder = DirectCast(New FilterGraph(), IGraphBuilder)
            CaptureGraphBuilder = DirectCast(New CaptureGraphBuilder2(), ICaptureGraphBuilder2)
            MediaControl = DirectCast(GraphBuilder, IMediaControl)
            VideoWindow = DirectCast(GraphBuilder, IVideoWindow)
            MediaEventEx = DirectCast(GraphBuilder, IMediaEventEx)

            ' Zero is passed as the instance data. From then on, WndProc calls HandleGraphEvent
            ' whenever this message arrives.
            DsError.ThrowExceptionForHR(MediaEventEx.SetNotifyWindow(Me.Handle, WM_GRAPHNOTIFY, IntPtr.Zero))

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            btn_Ativar.Enabled = True
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first enumerated video input device bound as an IBaseFilter. If none exists or
    ''' enumeration fails, it reports the error and returns Nothing. Only one moniker is fetched, so
    ''' with several cameras the first one in the enumeration is used.
    ''' </summary>
    Public Function Busca_Camera() As IBaseFilter

        Try
            frm_Principal.st_Status.Text = "Aguarde... Iniciando Busca do Driver de Vídeo."
            System.Windows.Forms.Application.DoEvents()

            Dim hr As Integer = 0
            Dim Devices As System.Runtime.InteropServices.ComTypes.IEnumMoniker = Nothing
            Dim MonArray As System.Runtime.InteropServices.ComTypes.IMoniker() = New System.Runtime.InteropServices.ComTypes.IMoniker(0) {}
            Dim Source As [Object] = Nothing

            Dim devEnum As ICreateDevEnum = DirectCast(New CreateDevEnum(), ICreateDevEnum)

            hr = devEnum.CreateClassEnumerator(FilterCategory.VideoInputDevice, Devices, DirectShowLib.CDef.None)

            frm_Principal.st_Status.Text = "Aguarde... Criando Marcador de Captura Gráfica."
            System.Windows.Forms.Application.DoEvents()

            DsError.ThrowExceptionForHR(hr)

            ' A device enumerator that is no COM object (this machine's, which has no DirectShow) holds no
            ' reference to release.
            If Marshal.IsComObject(devEnum) Then Marshal.ReleaseComObject(devEnum)

            ' CreateClassEnumerator leaves the enumerator Nothing when the category has no
            ' devices, so this case gets its own error.
            If Devices Is Nothing Then
                Throw New ApplicationException("No video capture device was detected.\r\n\r\n" + "This sample requires a video capture device, such as a USB WebCam,\r\n" + "to be installed and working properly.  The sample will now close.")
            End If

            ' Next returns 0 only when it filled the single array slot, meaning at least one
            ' device was listed.
            If Devices.[Next](MonArray.Length, MonArray, IntPtr.Zero) = 0 Then

                Dim Iid As Guid = GetType(IBaseFilter).GUID

                ' Binds the moniker to the filter interface by its GUID, and Source receives the
                ' device filter.
                MonArray(0).BindToObject(Nothing, Nothing, Iid, Source)
            Else

                Throw New ApplicationException("Habilite Captura/Acesso de Video!")

            End If

            ' The moniker and the enumerator are released once binding is done. The returned
            ' filter keeps its own reference.
            Marshal.ReleaseComObject(MonArray(0))
            '*******************************************************************************************
            Marshal.ReleaseComObject(Devices)

            Return DirectCast(Source, IBaseFilter)
        Catch ex As Exception
            btn_Ativar.Enabled = True
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Requires VideoWindow from Get_Interfaces and a graph already rendered by Captura_Video. If
    ''' any step fails, the catch restores btn_Ativar so the user can try again.
    ''' </summary>
    Public Sub Set_Video_Cam()
        Try
            'Set the video window to be a child of the main window
            DsError.ThrowExceptionForHR(VideoWindow.put_Owner(pic_Imagem.Handle))
            ' Set video window style and position
            DsError.ThrowExceptionForHR(VideoWindow.put_WindowStyle(WindowStyle.Child Or WindowStyle.ClipChildren))
            ' Make the video window visible, now that it is properly positioned
            '*********************************************************************************
            '* chamo o metodo de redimencionamento zoom do vídeo.
            Call Redimensina_Video()

            '*********************************************************************************
            DsError.ThrowExceptionForHR(VideoWindow.put_Visible(OABool.True))
        Catch ex As Exception
            btn_Ativar.Enabled = True
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Every window message of the form passes through here. The base call at the end keeps normal
    ''' form processing, and any exception is reported instead of escaping the message loop.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            ' Listen for graph notifications
            If m.Msg = WM_GRAPHNOTIFY Then
                Call HandleGraphEvent()
            End If

            ' Pass this message to the video window for notification of system changes
            If VideoWindow IsNot Nothing Then
                VideoWindow.NotifyOwnerMessage(m.HWnd, m.Msg, m.WParam.ToInt32(), m.LParam.ToInt32())
            End If
            MyBase.WndProc(m)
        Catch ex As Exception
            btn_Ativar.Enabled = True
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Drains every queued graph event with a zero timeout and frees each event's parameters. No
    ''' event code is acted on.
    ''' </summary>
    Public Sub HandleGraphEvent()
        Try
            ' Make sure that we don't access the media event interface
            ' after it has already been released.
            If MediaEventEx Is Nothing Then
                Return
            End If

            Dim ec As EventCode
            Dim p1 As Integer
            Dim p2 As Integer

            ' Process all queued events
            While MediaEventEx.GetEvent(ec, p1, p2, 0) = 0

                ' Free memory associated with callback, since we're not using it
                DsError.ThrowExceptionForHR(MediaEventEx.FreeEventParams(ec, p1, p2))

            End While
        Catch ex As Exception
            btn_Ativar.Enabled = True
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' Calling this function releases all the DirectShow filters and
    ' returns resources back to the operating system. Calling this
    ' function isn't critical, but is good hygiene particularly in a
    ' C++ program where memory leaks can result from neglecting to
    ' call this. In a C# or VB program, the .NET runtime system will
    ' perform garbage collection and clean up after you, but it still
    ' won't release hardware or other resources until garbage
    ' collection actually runs, which could be a long time after this
    ' objects Dispose method is called.
    Public Sub Fechar_Camera()
        Try
            ' The graph is stopped first, while it is still attached to the form and the picture
            ' box.
            If MediaControl IsNot Nothing Then
                MediaControl.StopWhenReady()
            End If

            ' Set even when no graph exists, so a later Set_Estado_Camera(True) cannot treat a
            ' released graph as running.
            CurrentState = PlayState.Stopped

            ' Notifications are unhooked, and the video window is hidden and unparented, before
            ' the interfaces are released. This stops a released graph from posting to the form or
            ' drawing into pic_Imagem.
            If MediaEventEx IsNot Nothing Then
                MediaEventEx.SetNotifyWindow(IntPtr.Zero, WM_GRAPHNOTIFY, IntPtr.Zero)
            End If

            If VideoWindow IsNot Nothing Then
                VideoWindow.put_Visible(OABool.False)
                VideoWindow.put_Owner(IntPtr.Zero)
            End If

            If rot IsNot Nothing Then
                rot.Dispose()
                rot = Nothing
            End If

            ' Release DirectShow interfaces
            Try

                ' Also called with no graph built, on the first preview and on close. In that case
                ' the first ReleaseComObject on Nothing throws, the inner catch absorbs it, and
                ' the fields keep their values.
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

            Catch ex1 As Exception
            End Try
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Starts or stops the preview of an existing graph without rebuilding it. Run is skipped when
    ''' the preview is already running, while stopping always calls StopWhenReady. With no graph it
    ''' only updates the status text.
    ''' </summary>
    Public Sub Set_Estado_Camera(ByVal showVideo As Boolean)
        Try
            If MediaControl Is Nothing Then

                frm_Principal.st_Status.Text = "Aguarde... Controle de Video está Desativado."
                System.Windows.Forms.Application.DoEvents()
                Return

            End If

            If showVideo Then
                If CurrentState <> PlayState.Running Then
                    frm_Principal.st_Status.Text = "Aguarde... Iniciando Visualização de Vídeo."
                    System.Windows.Forms.Application.DoEvents()
                    MediaControl.Run()
                    CurrentState = PlayState.Running
                End If
            Else
                frm_Principal.st_Status.Text = "Aguarde... Parando Visualização de Vídeo."
                System.Windows.Forms.Application.DoEvents()
                MediaControl.StopWhenReady()
                CurrentState = PlayState.Stopped
            End If

        Catch ex As Exception
            btn_Ativar.Enabled = True
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Places the video at 0,0 inside pic_Imagem at the box's size, for example 320 by 240.
    ''' Coordinates are relative to the owner window set in Set_Video_Cam.
    ''' </summary>
    Public Sub Redimensina_Video()
        Try
            If VideoWindow IsNot Nothing Then
                VideoWindow.SetWindowPosition(0, 0, pic_Imagem.Width, pic_Imagem.ClientSize.Height)
            End If
        Catch ex As Exception
            btn_Ativar.Enabled = True
            btn_Capturar.Enabled = False
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#Region "Evento do Formulário"

    ''' <summary>
    ''' Closes both recordsets and releases the camera graph before Libera_Form. Fechar_Camera also
    ''' copes with a graph that was never built.
    ''' </summary>
    Private Sub frm_Importar_Arquivos_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbArquivos.State = 1 Then TbArquivos.Close()
            TbArquivos = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing
            Call Fechar_Camera()
            Call Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only users with X_ALTERAR are prompted, and only while btn_Editar is disabled (an edit is
    ''' pending). Cancel keeps the form open. Yes saves and keeps the form open if btn_Salvar is
    ''' still enabled, meaning Gravar refused. No clears the errors and disposes the form when the
    ''' MDI parent is closing. Any error flag still set afterwards cancels the close.
    ''' </summary>
    Private Sub frm_Importar_Arquivos_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                            If btn_Salvar.Enabled = True Then
                                e.Cancel = True
                                Exit Sub
                            End If
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then Dispose()
                    End Select
                End If
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The single dispatcher for record actions, reached both from the keyboard and from the menu
    ''' buttons, which resend these keys. Each branch runs only when Shift is not held, and the key
    ''' codes come from the global Cd_ values.
    ''' </summary>
    Private Sub frm_Importar_Arquivos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then 'Novo
                e.Handled = False
                Call Novo(0)
                If txt_Arquivo.Enabled = True Then txt_Arquivo.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then 'Gravar
                e.Handled = False
                Call Gravar(0)
            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then 'Pesquisar
                e.Handled = False
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    ' Prompts only when an edit is pending and Verifica_Localizar accepts the
                    ' current code in TBL_BIBLIOTECA_DOCUMENTOS.
                    If btn_Editar.Enabled = False AndAlso Verifica_Localizar(lbl_Cod.Text, "TBL_BIBLIOTECA_DOCUMENTOS", "CD_ARQUIVO", 0) = True Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        Else
                            frm_Principal.ErrorProvider.Clear()
                        End If
                    End If
                End If
                ' An error flag still set after the optional save stops the search, so the current
                ' record stays on screen.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then Exit Sub
                ' frm_Nome passes the caller's name to the search form. Localizar then loads
                ' whatever code the search leaves in Codigo_Pesquisado, or nothing when that code
                ' is 0.
                frm_Nome = frm_Arquivo
                Call Centra_Pesquisa(frm_PesqImportar_Arquivos, "frm_Importar_Arquivos")
                Call Localizar()
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = 0 Then 'Imprimir
                e.Handled = False
                Call Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then 'Alterar
                e.Handled = False
                Call Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then 'Excluir
                e.Handled = False
                Call Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then 'Cancelar
                e.Handled = False
                If txt_Arquivo.Enabled = True Then txt_Arquivo.Focus()
                Call Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then 'Informações sobre tabelas envolvidas no cadastro
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_BIBLIOTECA_DOCUMENTOS", "SEL_BIBLIOTECA_DOCUMENTOS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then ' Sair do formulário
                e.Handled = False
                Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Importar_Arquivos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. Permissions are loaded before Novo(0), because Controla_Botoes reads
    ''' TbPermissoes. frm_Arquivo is copied from frm_Chamou only after Novo, and frm_Chamou is then
    ''' cleared so the next form opened does not see this caller's name.
    ''' </summary>
    Private Sub frm_Importar_Arquivos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)
            TbArquivos.ActiveConnection = CnBanco
            ' Value 3 is ADO's client cursor location, which gives Localizar the real RecordCount.
            TbArquivos.CursorLocation = 3 'CursorLocationEnum.adUseClientBatch

            Call Novo(0)

            frm_Arquivo = frm_Chamou
            frm_Chamou = ""

            ' Shows how many files the calling record already has as soon as the form opens.
            Call Get_Numero_Documentos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A changed, empty name sets the flag that Gravar and FormClosing check through
    ''' Verifica_ErrorProvider. A changed, non-empty name clears the flag by passing an empty
    ''' message.
    ''' </summary>
    Private Sub txt_Arquivo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Arquivo.Validating
        Try
            'SÓ CONTINUA SE ALGUM DADO FOI MODIFICADO
            If txt_Arquivo.Text = txt_DescCampo Then Exit Sub
            If Trim(txt_Arquivo.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Arquivo, "O Nome do Arquivo é Obrigatório.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Arquivo, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Eventos dos Botões do Menu"
    ''' <summary>
    ''' Resends the shortcut key instead of acting directly, so frm_Importar_Arquivos_KeyDown
    ''' handles clicks and keys the same way. Busca_Descricao_Tecla supplies the key name that
    ''' SendKeys expects inside braces.
    ''' </summary>
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")  'Incluir
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")  'Alterar
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")  'Excluir
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' frm_Chamou gets this form's name before the search key is sent. The search branch of
            ' KeyDown then sets frm_Nome from frm_Arquivo.
            frm_Chamou = Me.Name
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")  'Localizar
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")  'Imprimir
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")  'Gravar
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")  'Cancelar
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")  'Ajuda
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")  'Informação das Tabelas
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")  'Sair
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' When frm_Nome is CHAMOU_CADASTRO and Codigo_Pesquisado holds a code, the record loads as
    ''' soon as the form appears. lkb_Pasta_LinkClicked sets the same pair of values before it opens
    ''' the folder form.
    ''' </summary>
    Private Sub frm_Importar_Arquivos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then Call Localizar()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Eventos dos Campos do Formulário"

    Private Sub txt_Arquivo_GotFocus(sender As Object, e As EventArgs) Handles txt_Arquivo.GotFocus
        Call ComFocus(txt_Arquivo, "Nome do Arquivo.", 0)
    End Sub

    Private Sub txt_Arquivo_LostFocus(sender As Object, e As EventArgs) Handles txt_Arquivo.LostFocus
        Call SemFocus(txt_Arquivo, 1)
    End Sub

    Private Sub txt_Arquivo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Arquivo.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    ''' <summary>
    ''' Only records the chosen path. Gravar reads the bytes at save time, so the file must still
    ''' exist then. Cancelling the dialog keeps the previous path.
    ''' </summary>
    Private Sub btn_Buscar_Click(sender As Object, e As EventArgs) Handles btn_Buscar.Click
        Try
            Dim dlgOpen = New OpenFileDialog
            dlgOpen.Title = "Selecione o Documento"
            dlgOpen.Filter = "Documento (*.*) |*.*"

            If dlgOpen.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Caminho_Arquivo = dlgOpen.FileName
                lk_Arquivo.Text = dlgOpen.FileName
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub lk_Arquivo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_Arquivo.LinkClicked
        ' Process.Start opens the file with the program the shell associates with its type. A
        ' missing file does nothing.
        If IO.File.Exists(Caminho_Arquivo) Then
            System.Diagnostics.Process.Start(Caminho_Arquivo)
        End If
    End Sub

    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        Call ComFocus(txt_OBS, "Observações Gerais.", 0)
    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        Call SemFocus(txt_OBS, 1)
    End Sub

    Private Sub txt_Pasta_GotFocus(sender As Object, e As EventArgs) Handles txt_Pasta.GotFocus
        Call ComFocus(txt_Pasta, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_Pasta_LostFocus(sender As Object, e As EventArgs) Handles txt_Pasta.LostFocus
        Call SemFocus(txt_Pasta, 1)
    End Sub

    Private Sub txt_Pasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Pasta.KeyPress
        ' Numeros works on the character code, and its result is converted back into the typed
        ' Char.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Pasta_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Pasta.KeyDown
        Try
            'Botão para Campos de Pesquisa
            If e.KeyCode = Cd_Campo_Pesq Then 'Pressione F7 para Pesquisar
                ' The search key calls the folder search handler directly, passing the
                ' KeyEventArgs as its EventArgs.
                Call btn_Pasta_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' An empty code flags an error and clears the folder name, and text equal to the baseline is
    ''' skipped. A number is looked up, so 3 runs SELECT DS_PASTA ... WHERE CD_PASTA = 3. An unknown
    ''' code both flags the field and cancels Validating, which keeps focus on it. Non-numeric text
    ''' only flags.
    ''' </summary>
    Private Sub txt_Pasta_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Pasta.Validating
        Try
            If txt_Pasta.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pasta, "Código da Pasta é Obrigatório.")
                lbl_Pasta.Text = ""
            ElseIf txt_Pasta.Text = txt_DescCampo Then
                Exit Sub
            Else
                If IsNumeric(txt_Pasta.Text) Then
                    Dim TbCodigo As New ADODB.Recordset
                    With TbCodigo
                        .ActiveConnection = CnBanco
                        .CursorLocation = 3 'CursorLocationEnum.adUseClientBatch
                        Const SQLCODIGO As String = "SELECT DS_PASTA FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS_PASTAS WHERE CD_PASTA = "
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbCodigo, SQLCODIGO & txt_Pasta.Text)
                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pasta, "Nenhum Registro com este Código")
                            e.Cancel = True
                        Else
                            lbl_Pasta.Text = .Fields("DS_PASTA").Value
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pasta, "")
                        End If
                        .Close()
                    End With
                    TbCodigo = Nothing
                Else
                    lbl_Pasta.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pasta, "Código da Pasta é Obrigatório.")
                End If

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pasta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Pasta.Click
        Try
            'Variável de Ambiente para guardar o Formulario que chamou a pesquisa
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqBiblioteca_Documentos_Pastas, "frm_Biblioteca_Documentos_Pastas")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub lkb_Pasta_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lkb_Pasta.LinkClicked
        frm_Nome = "CHAMOU_CADASTRO"
        ' A non-numeric folder code leaves Codigo_Pesquisado as it was before the folder form
        ' opens modally.
        If IsNumeric(txt_Pasta.Text) Then Codigo_Pesquisado = txt_Pasta.Text
        Call CentraMDIFilho_Modal(frm_Biblioteca_Documentos_Pastas, 0)
    End Sub

    ''' <summary>
    ''' Capturar is enabled here only when Captura_Video left the preview running.
    ''' </summary>
    Private Sub btn_Ativar_Click(sender As Object, e As EventArgs) Handles btn_Ativar.Click
        ' Captura_Video reports its own errors, so CurrentState is the only sign that the preview
        ' really started.
        Call Captura_Video()
        btn_Capturar.Enabled = (CurrentState = PlayState.Running)
    End Sub

    ''' <summary>
    ''' Takes a snapshot by pausing the preview and copying pic_Imagem's screen area, because the
    ''' renderer draws into its own child window. The bitmap is saved as a JPEG in the application
    ''' folder, becomes the file Gravar will store, and the camera is then released.
    ''' </summary>
    Private Sub btn_Capturar_Click(sender As Object, e As EventArgs) Handles btn_Capturar.Click
        Try
            ' Pausing freezes the current frame on screen before the copy.
            MediaControl.Pause()
            btn_Ativar.Enabled = True
            btn_Capturar.Enabled = False

            Dim pbImage As New PictureBox()

            Dim bmp As Bitmap = New Bitmap(pic_Imagem.Width, pic_Imagem.Height)

            Using canvas = Graphics.FromImage(bmp)
                ' CopyFromScreen needs screen coordinates, so the picture box origin is converted
                ' first. Anything covering the box on screen at that moment ends up in the image.
                Dim canvasLoc As Point = pic_Imagem.PointToScreen(New Point(0, 0))
                canvas.CopyFromScreen(canvasLoc.X, canvasLoc.Y, 0, 0, bmp.Size)
            End Using

            pbImage.Image = bmp
            pic_Imagem.Image = bmp

            ' The JPEG is named after txt_Arquivo when that is filled, so "Etiqueta" gives
            ' Etiqueta.jpg in the application folder; otherwise the name is Imagem_Cam.jpg. Any
            ' existing file of that name is deleted before saving.
            If Trim(txt_Arquivo.Text) <> "" Then
                If File.Exists(My.Application.Info.DirectoryPath & "\" & txt_Arquivo.Text & ".jpg") Then File.Delete(My.Application.Info.DirectoryPath & "\" & txt_Arquivo.Text & ".jpg")
                pbImage.Image.Save(My.Application.Info.DirectoryPath & "\" & txt_Arquivo.Text & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                lk_Arquivo.Text = My.Application.Info.DirectoryPath & "\" & txt_Arquivo.Text & ".jpg"
                Caminho_Arquivo = My.Application.Info.DirectoryPath & "\" & txt_Arquivo.Text & ".jpg"
            Else
                If File.Exists(My.Application.Info.DirectoryPath & "\Imagem_Cam.jpg") Then File.Delete(My.Application.Info.DirectoryPath & "\Imagem_Cam.jpg")
                pbImage.Image.Save(My.Application.Info.DirectoryPath & "\Imagem_Cam.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                lk_Arquivo.Text = My.Application.Info.DirectoryPath & "\Imagem_Cam.jpg"
                Caminho_Arquivo = My.Application.Info.DirectoryPath & "\Imagem_Cam.jpg"
            End If

            ' Only frm_Ordem_Servico changes anything here. It builds the name from the order code
            ' and ed_NrItens + 1, so order 120 with 3 files gives "Ordem de Serviço Numero 120
            ' Imagem Item Numero 4". The JPEG above already has its name; this text only becomes
            ' DS_ARQUIVO when saved.
            Select Case frm_Arquivo
                Case "frm_Orcamentos"
                Case "frm_Orcamentos_Balcao"
                Case "frm_Clientes"
                Case "frm_Fornecedor"
                Case "frm_Funcionario"
                Case "frm_Vendedor"
                Case "frm_Transportador"
                Case "frm_Financeiro_Titulos_APagar"
                Case "frm_Financeiro_Titulos_AReceber"
                Case "frm_Notas_Faturamento"
                Case "frm_Notas_Faturamento_NFSe"
                Case "frm_Outras_Notas"
                Case "frm_NotaFiscal_Entrada"
                Case "frm_Financeiro_Lancamentos_Diarios"
                Case "frm_Materiais"
                Case "frm_Ordem_Servico"
                    If Not IsNumeric(ed_NrItens.Text) Then
                        ed_NrItens.Text = "0"
                    End If
                    txt_Arquivo.Text = "Ordem de Serviço Numero " & frm_Ordem_Servico.lbl_Cod.Text & " Imagem Item Numero " & ed_NrItens.Text + 1
                Case "frm_Empresa"
                Case "frm_Contratos_Gestao"
                Case "frm_Pedidos"
                Case "frm_Pedidos_Rapido"
                Case "frm_Pedidos_Balcao"
            End Select

            ' The graph is released after the snapshot. btn_Ativar was re-enabled above, so the
            ' next preview builds a new graph.
            Call Fechar_Camera()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The form assigns only Stopped and Running. The pause in btn_Capturar_Click is followed by
    ''' Fechar_Camera, which sets Stopped.
    ''' </summary>
    Public Enum PlayState

        Stopped = 0
        Paused
        Running
        Init
    End Enum

End Class
