' Manages a billing-note installment screen: it sets toolbar images, enables buttons and fields
' from the user's permission flags, runs the edit and cancel flow, and prints the invoice report
' and its duplicate. The TbPermissoes recordset is shared state, and Controla_Botoes and Relatorio
' read its X_INCLUIR, X_ALTERAR and X_EXCLUIR fields, so it must already be open on the user's row
' before they run. Controla_Botoes also owns two screen snapshots, Vetor_Dados_Anterior and
' Vetor_Dados_Atual: state 1 empties them and state 4 compares and records them after each save.
' Every method catches its own exceptions and sends the message plus the method name to
' Trata_Erros.
Imports ADODB
Imports System.Reflection
Imports System.Math

Imports Microsoft.VisualBasic.ApplicationServices
Imports prj_PDV.Procedures
Imports prj_PDV.Mensagens
Imports nMivorio.Componentes
Imports prj_PDV.Calculo
Imports prj_PDV.Funcao

Partial Public Class frm_Notas_Faturamento_Parcelas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens TbPermissoes on the permissions view for this form and the current user, then marks
    ''' the caption read-only when the user may not include, delete or alter. No statement assigns a
    ''' return value, so callers only get the side effects on TbPermissoes and the caption.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte

        Try

            Me.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."

            ' Lets the status bar repaint before the query blocks the UI thread.
            Application.DoEvents()

            '-----------------------------------------------------------------------------------
            ' Abrindo Conexao com o Banco de Dados.
            '-----------------------------------------------------------------------------------
            With TbPermissoes

                ' Client-side cursor, so the whole result is fetched into memory and the fields
                ' can be read later by Controla_Botoes without another round trip.
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

            End With

            '-----------------------------------------------------------------------------------
            ' Montando Select para retornar os Valores da Permissoes para o Formulario.
            '-----------------------------------------------------------------------------------
            Dim sSQL As String

            ' Rows are matched by Me.Name, so renaming the form changes which permission rows are
            ' found. Only the first returned row is used below.
            sSQL = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbPermissoes, sSQL)

            '=======================================================================================================
            sSQL = String.Empty
            '=======================================================================================================

            '-----------------------------------------------------------------------------------
            ' VERIFICA SOMENTE LEITURA.
            '-----------------------------------------------------------------------------------
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then

                ' All three flags must be False. If the query returns no row, reading Fields at
                ' EOF raises an ADO error, which goes to the Catch and leaves the caption
                ' unchanged.
                Me.Text = Me.Text & " - SOMENTE LEITURA"

            End If

        Catch ex1 As Exception

            Trata_Erros(ex1.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Exit Function

        End Try

    End Function

    ''' <summary>
    ''' Gives each toolbar button a picture from the main form's shared image list, taken by fixed
    ''' position.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            '-----------------------------------------------------------------------------------
            ' Botões do ToolStrip.
            '-----------------------------------------------------------------------------------
            Nav_Bar.ImageList = frm_Principal.img_Menus
            ' The indexes depend on the order of images in frm_Principal.img_Menus. Index 3 and
            ' index 10 are not used here.
            btn_Novo.Image = frm_Principal.img_Menus.Images.Item(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images.Item(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images.Item(2)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images.Item(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images.Item(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images.Item(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
            ''================================================================
            btn_GerarParcelas.Image = frm_Principal.img_Menus.Images.Item(11)
            btn_Duplicata.Image = frm_Principal.img_Menus.Images.Item(28)
            ''================================================================
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images.Item(96)
            ' Index 127 needs at least 128 images in the list. A missing index throws, the Catch
            ' reports it, and the buttons after that point keep no image.
            btn_Excluir_Multiplo.Image = frm_Principal.img_Menus.Images.Item(127)

        Catch ex1 As Exception

            Trata_Erros(ex1.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Sets field editability and button states for one of three screen states: 1 for a new or
    ''' blank record, 3 for editing, and 4 after saving. Any other Comando value changes only the
    ''' status text. A user with none of the three rights gets the read-only branch whatever Comando
    ''' is.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)

        Try

            Me.st_Status.Text = "Aguarde... Configurando Menu."

            Application.DoEvents()


            ' In the read-only branch, Cancelar is left untouched and the snapshot arrays are not
            ' reset.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then

                '-----------------------------------------------------------------------------------
                ' Desabilita Edição dos Campos.
                '-----------------------------------------------------------------------------------
                Habilita_Campo(2, Me)

                '-----------------------------------------------------------------------------------
                ' Desabilita botões Novo, Salvar, Editar e Excluir.
                '-----------------------------------------------------------------------------------
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

            Else

                Select Case Comando

                    Case 1 ' ::: ESTADO INICIAL. :::
                        '-----------------------------------------------------------------------------------
                        ' Habilita Edição dos Campos.
                        '-----------------------------------------------------------------------------------
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then

                            ' With include rights, the initial state also enables Excluir next to
                            ' Salvar.
                            Habilita_Campo(1, Me)

                            '-----------------------------------------------------------------------------------
                            ' Habilita botões Salvar e Excluir.
                            '-----------------------------------------------------------------------------------
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True

                        Else

                            '-----------------------------------------------------------------------------------
                            ' Desabilita Edição dos Campos.
                            '-----------------------------------------------------------------------------------
                            Habilita_Campo(2, Me)

                            '-----------------------------------------------------------------------------------
                            ' Desabilita botões Salvar e Excluir.
                            '-----------------------------------------------------------------------------------
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False

                        End If

                        ' Each array becomes one element long (Length 1). This means no baseline
                        ' exists, so the first save after a new record writes no change history in
                        ' Case 4.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        '-----------------------------------------------------------------------------------
                        ' Desabilita botões Novo e Editar.
                        '-----------------------------------------------------------------------------------
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        ' Blanking the installment number makes a later Cancelar take its reset
                        ' branch instead of reloading a record.
                        Me.ed_NrParcela.Text = ""

                        Formata_Campos()

                        Carrega_Dados_Cabecalho()

                        frm_Principal.ErrorProvider.Clear()

                    Case 3 ' ::: CONFIRMA ALTERACAO. :::

                        ' Without alter rights, Case 3 changes nothing, so buttons and fields stay
                        ' as they were.
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            '-----------------------------------------------------------------------------------
                            ' Habilita Edição dos Campos.
                            '-----------------------------------------------------------------------------------
                            Habilita_Campo(1, Me)

                            '-----------------------------------------------------------------------------------
                            ' Habilita botão Salvar e desabilita botão Editar.
                            '-----------------------------------------------------------------------------------
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False

                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If

                            btn_Cancelar.Enabled = True

                        End If

                    ' After a save, only Novo and Editar can end up enabled, and each depends on
                    ' its own right.
                    Case 4 ' ::: POS_SALVAMENTO. :::
                        '-----------------------------------------------------------------------------------
                        ' Desabilita Edição dos Campos.
                        '-----------------------------------------------------------------------------------
                        Habilita_Campo(2, Me)

                        '-----------------------------------------------------------------------------------
                        ' Habilita Botão NOVO.
                        '-----------------------------------------------------------------------------------
                        If (TbPermissoes.Fields("X_INCLUIR").Value = True) Then
                            btn_Novo.Enabled = True
                        Else
                            btn_Novo.Enabled = False
                        End If

                        '-----------------------------------------------------------------------------------
                        ' Desabilita botão Salvar.
                        '-----------------------------------------------------------------------------------
                        btn_Salvar.Enabled = False

                        '-----------------------------------------------------------------------------------
                        ' Habilita Botão Editar.
                        '-----------------------------------------------------------------------------------
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            btn_Editar.Enabled = True
                        Else
                            btn_Editar.Enabled = False
                        End If

                        '-----------------------------------------------------------------------------------
                        ' Desabilita botoes Excluir e Cancelar.
                        '-----------------------------------------------------------------------------------
                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False

                        frm_Principal.ErrorProvider.Clear()

                        ' Captures the values currently on screen for this form.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        ' History is written only when a real baseline exists, meaning more than
                        ' one element. Example: after Case 1, Anterior has Length 1, so the first
                        ' save is skipped here. Later saves compare against the snapshot kept at
                        ' the line below and log to TBL_NOTAS_FATURAMENTO_PARCELAS under the key
                        ' in lbl_ID.
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Grava_Vetor_Dados_Tela(Me, "TBL_NOTAS_FATURAMENTO_PARCELAS", Me.lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        ' The snapshot just taken becomes the baseline for the next save.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select

            End If

            Me.st_Status.Text = "Pronto."

        Catch ex1 As Exception

            Trata_Erros(ex1.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Prints the note report for the current launch code, and first makes sure the record has been
    ''' saved. If there is no numeric launch code, it saves with Gravar(0). If the code is still not
    ''' numeric afterwards, it stops without printing.
    ''' </summary>
    Private Sub Relatorio()

        Try

            If Not IsNumeric(ed_Lancamento.Text) Then
                Gravar(0) ' verifica codigo do lançamento
                If Not IsNumeric(ed_Lancamento.Text) Then
                    Exit Sub
                End If
            Else

                ' A disabled Editar button with alter rights means an edit is in progress (Case 3
                ' state), so the user is offered a save before printing. Answering No prints what
                ' is already stored.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If Me.btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Gravar(0)
                        End If
                    End If
                End If
            End If

            Me.st_Status.Text = "Aguarde... Configurando Relatório."

            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The filter is built from ed_Lancamento, which is numeric by this point. For example,
            ' launch 125 gives "{SRE_NOTAS_FATURAMENTO.CD_LANCAMENTO} = 125". It is set before
            ' Centra_Relatorio, which receives only the layout and titles.
            Ds_Formula_Relatorio = "{SRE_NOTAS_FATURAMENTO.CD_LANCAMENTO} = " & ed_Lancamento.Text
            Centra_Relatorio("rel_NotaFaturamento.lay", "DADOS DA NOTA FISCAL DE VENDA.", "Relatório de Nota Fiscal de Venda", False, 0)

        Catch ex1 As Exception

            Trata_Erros(ex1.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Prints the duplicate only for an invoiced note whose wallet allows duplicates, then opens
    ''' the print settings and the duplicate layout filtered by the header's launch code.
    ''' </summary>
    Private Sub Relatorio_Duplicata()

        Try


            ' Both a numeric document number and status "2" are needed. For example, status "99"
            ' is refused even when a document number exists.
            If (Not IsNumeric(Me.Dados_Cabecalho.Nr_Documento.Text) _
                Or Me.Dados_Cabecalho.Cod_Status.Text <> "2") Then
                MsgBox("Lançamento Atual ainda não foi Faturado. Processo não pode ser Realizado.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If


            Me.st_Status.Text = "Aguarde... Verificando Carteira."

            Application.DoEvents()

            '-----------------------------------------------------------------------------------
            ' Declaracaoo de Variaveis usadas no processamento.
            '-----------------------------------------------------------------------------------
            Dim sSQL As String
            ' A local recordset, used only for the wallet check and closed on both exits below.
            Dim TbCarteiras As New Recordset

            '-----------------------------------------------------------------------------------
            ' Abrindo Conexao com o Banco de Dados.
            '-----------------------------------------------------------------------------------
            With TbCarteiras

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                '-----------------------------------------------------------------------------------
                ' Montando Select para retornar a Carteira do lançamento.
                '-----------------------------------------------------------------------------------
                sSQL = "SELECT X_DUPLICATA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE (CD_CARTEIRA = " & Val(Me.Dados_Cabecalho.Cod_Carteira.Text) & ")"

                ' Val turns an empty or non-numeric wallet code into 0. If no wallet row matches,
                ' printing is refused as for a wallet that does not allow it.
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbCarteiras, sSQL)

                '=======================================================================================================
                sSQL = String.Empty
                '=======================================================================================================

                '-----------------------------------------------------------------------------------
                ' Verificando se Carteira Permite Impressão. 
                '-----------------------------------------------------------------------------------
                If .EOF OrElse .Fields("X_DUPLICATA").Value = False Then

                    ' The message shows the trimmed wallet code and its description from the
                    ' header.
                    MsgBox("Não é Permitida a Impressão de Duplicata para a Carteira:" & vbCr & Trim(Me.Dados_Cabecalho.Cod_Carteira.Text) & " - " & Me.Dados_Cabecalho.Ds_Carteira.Text, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    ' Closes the recordset before the early exit, since the later Close is skipped
                    ' on this path.
                    .Close()
                    Exit Sub

                End If

                .Close()

                TbCarteiras = Nothing

            End With

            Me.st_Status.Text = "Aguarde... Configurando Relatório."

            Application.DoEvents()

            ' Marks the caller with the suffix "_Duplicata" before the settings form opens, to
            ' tell it apart from the plain report started by the same form.
            frm_Chamou = Me.Name & "_Duplicata"
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The filter uses the header's Cod_Lancamento, not ed_Lancamento as Relatorio does.
            Ds_Formula_Relatorio = "{SEL_NOTAS_FATURAMENTO_DUPLICATA.CD_LANCAMENTO} = " & Me.Dados_Cabecalho.Cod_Lancamento.Text
            Centra_Relatorio("rel_Faturamento_Duplicata.lay", "DUPLICATA.", "Duplicata", False, 0)

        Catch ex1 As Exception

            Trata_Erros(ex1.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Switches to edit mode after three guards, in this order: the note status, whether Editar is
    ''' enabled, and the allowed-days check on the registration date. Because the status check comes
    ''' first, its warning appears even when Editar is disabled.
    ''' </summary>
    Private Sub Alterar()

        Try

            ' Status "2" (invoiced) and "99" (finalized) both block editing, and the warning names
            ' the note number.
            If Me.Dados_Cabecalho.Cod_Status.Text = "2" _
            Or Me.Dados_Cabecalho.Cod_Status.Text = "99" Then
                MsgBox("Atenção... Nota Fiscal Nr. " & Me.Dados_Cabecalho.Nr_Documento.Text & " FINALIZADA OU FATURADA." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' This exits silently, covering calls made while editing is already active or not
            ' allowed.
            If btn_Editar.Enabled = False Then
                Exit Sub
            End If

            ' Verifica_Dias_Alterar_Dados receives the form and ed_DtCadastro. A False result
            ' stops the edit before any button state changes.
            If Not Verifica_Dias_Alterar_Dados(Me, ed_DtCadastro.Text) Then
                Exit Sub
            End If

            Controla_Botoes(3)

            ' Focus is set only when the field is enabled, because Case 3 leaves fields disabled
            ' for users without alter rights.
            If Me.txt_VlParcela.Enabled = True Then
                '-----------------------------------------------------------------------------------
                ' Define Foco do Formulário.
                '-----------------------------------------------------------------------------------
                Me.txt_VlParcela.Focus()
            End If

            Me.st_Status.Text = "Pronto."

        Catch ex1 As Exception

            Trata_Erros(ex1.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Undoes pending changes. A numeric installment number reloads that record through
    ''' Codigo_Pesquisado and Localizar. Otherwise, for example after Case 1 has blanked the number,
    ''' the fields go through Type_Cast and the screen returns to the initial state.
    ''' </summary>
    Private Sub Cancelar()

        Try

            If IsNumeric(ed_NrParcela.Text) = True Then

                '-----------------------------------------------------------------------------------
                ' Carrega Informações.
                '-----------------------------------------------------------------------------------
                Codigo_Pesquisado = ed_NrParcela.Text
                ' Localizar reads the value placed in Codigo_Pesquisado on the line above, so that
                ' assignment must come first.
                Localizar()

            Else

                Type_Cast(Me)

                ' Type_Cast runs before Controla_Botoes(1), which then formats the fields and
                ' reloads the header.
                Controla_Botoes(1)

            End If

        Catch ex1 As Exception

            Trata_Erros(ex1.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Exit Sub

        End Try

    End Sub

End Class
