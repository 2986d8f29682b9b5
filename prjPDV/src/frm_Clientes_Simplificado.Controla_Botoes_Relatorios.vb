' Drives the client form's edit cycle, keying each button and field state to the X_INCLUIR,
' X_ALTERAR and X_EXCLUIR flags of TbPermissoes, and prints reports for the current record.
' Controla_Botoes is the central switch: mode 1 prepares a blank entry, mode 3 opens the shown
' record for editing, and mode 4 shows a loaded record read-only and audits what changed. Alterar,
' Cancelar and Excluir lead back into that switch, either directly or through Localizar and Novo.
' The three report routines first make sure lbl_Cod holds a saved numeric code, saving through
' Gravar(0) when needed, and then set the shared Ds_Formula_Relatorio filter.
' Carrega_Configuracoes_Empresa fills X_Gera_Conta_Adto and Cod_Conta_CTB_Adto from the company
' row for Codigo_Empresa.
Partial Public Class frm_Clientes_Simplificado
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comando picks the mode: 1 blanks the form for a new entry, 3 edits, and 4 shows a loaded
    ''' record. Any other value changes only the status text. When all three permission flags are
    ''' false, the form is locked whatever Comando is.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status bar repaint before the slower work below runs.
            System.Windows.Forms.Application.DoEvents()
            ' And, unlike AndAlso, reads all three flags. Only the all-false case locks the form,
            ' so a user with just X_EXCLUIR still reaches the Select below.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    Case 1
                        ' ===> Verifica Permissao para Incluir
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                            btn_SRF.Enabled = False
                        End If

                        Configura_Campos(Me)
                        ' Both snapshots shrink to one element. Because mode 4 audits only when
                        ' the previous snapshot has more than one element, the first display after
                        ' a new entry sets a baseline and writes no audit.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        ' Clearing X_Localizou marks that no record is loaded, so later steps
                        ' treat the screen as a new entry.
                        Me.X_Localizou = False

                        Ds_UF = ""
                        X_ESTRANGEIRA = False

                        frm_Principal.ErrorProvider.Clear()
                        txt_DescCampo = ""

                        Formata_Campos()

                    ' Without X_ALTERAR this mode does nothing, and the buttons keep their earlier
                    ' state.
                    Case 3
                        ' ===> Verifica Permissao para Alterar            
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            ' Edit is disabled while editing. The report routines read a disabled
                            ' Edit button as "editing in progress".
                            btn_Editar.Enabled = False

                            Configura_Campos(Me)

                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If
                            btn_Cancelar.Enabled = True

                            Replace(Replace(Replace(txt_NrCNPJ.Text, ".", ""), "/", ""), "-", "")
                        End If

                    ' Read-only view of a record that was just loaded or saved. New and Edit
                    ' follow their permissions, and Save, Delete and Cancel are turned off.
                    Case 4
                        Habilita_Campo(2, Me)
                        Formata_Campos()

                        Me.X_Localizou = False

                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            btn_Novo.Enabled = True
                        Else
                            btn_Novo.Enabled = False
                        End If


                        btn_Salvar.Enabled = False
                        ' ===> Verifica Permissao para Alterar            
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            btn_Editar.Enabled = True
                        Else
                            btn_Editar.Enabled = False
                        End If

                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False

                        frm_Principal.ErrorProvider.Clear()

                        ' The screen is captured, compared with the previous capture, and then
                        ' kept as the new baseline. For example, after one load the previous
                        ' capture has many elements, so the next mode-4 pass writes the
                        ' differences for the code in lbl_Cod to TBL_ENTIDADES.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Grava_Vetor_Dados_Tela(Me, "TBL_ENTIDADES", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Errors go to Trata_Erros with the method name attached, and the form stays open.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' An unsaved record is saved first, and the method stops if it still has no numeric code. A
    ''' saved record with a disabled Edit button, while the user holds X_ALTERAR, is being edited,
    ''' so the user is asked whether to save before printing.
    ''' </summary>
    Private Sub Relatorio()
        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        Select Case MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title)
                            Case MsgBoxResult.Yes
                                Gravar(0)
                        End Select
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            System.Windows.Forms.Application.DoEvents()

            ' The print settings form opens before the report is built.
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The filter restricts the report to the shown client. For example, code 42 gives
            ' "{SEL_CLIENTES.CD_ENTIDADE} = 42".
            Ds_Formula_Relatorio = "{SEL_CLIENTES.CD_ENTIDADE} = " & lbl_Cod.Text
            Centra_Relatorio("rel_Clientes.lay", "RELAÇÃO DE CLIENTES CADASTRADOS.", "Relatório de Clientes Cadastrados", False, 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the automatic client-advance settings of the current company into form-level fields,
    ''' using a client-side cursor.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Empresa()
        Dim TbEmpresa As New ADODB.Recordset
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Empresa."
            System.Windows.Forms.Application.DoEvents()

            Dim ssql As String

            With TbEmpresa
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ssql = "SELECT X_GERAR_CONTA_ADIANTAMENTO_CLIENTE_AUTOMATICO, CD_CONTA_CTB_ADIANTAMENTO_CLIENTE_AUTOMATICO FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbEmpresa, ssql)

                ssql = String.Empty
                X_Gera_Conta_Adto = .Fields("X_GERAR_CONTA_ADIANTAMENTO_CLIENTE_AUTOMATICO").Value

                ' A Null or non-numeric account code becomes an empty string, so callers test for
                ' "" rather than Null.
                If IsNumeric(.Fields("CD_CONTA_CTB_ADIANTAMENTO_CLIENTE_AUTOMATICO").Value) Then
                    Cod_Conta_CTB_Adto = .Fields("CD_CONTA_CTB_ADIANTAMENTO_CLIENTE_AUTOMATICO").Value
                Else
                    Cod_Conta_CTB_Adto = ""
                End If

                .Close()
                TbEmpresa = Nothing
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            ' This closes the recordset if an error struck after it was opened and before the
            ' explicit Close ran.
            If TbEmpresa IsNot Nothing AndAlso TbEmpresa.State = ADODB.ObjectStateEnum.adStateOpen Then
                TbEmpresa.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same save-then-print flow as Relatorio, but it filters SEL_ENTIDADES and prints the
    ''' individual registration sheet layout.
    ''' </summary>
    Private Sub Relatorio_PF()
        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        Select Case MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title)
                            Case MsgBoxResult.Yes
                                Gravar(0)
                        End Select
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            System.Windows.Forms.Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            Ds_Formula_Relatorio = "{SEL_ENTIDADES.CD_ENTIDADE} = " & lbl_Cod.Text
            Centra_Relatorio("rel_Ficha_Cadastral_PF.lay", "FICHA CADASTRAL.", "Ficha Cadastral", False, 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Relatorio_PF, with the company registration sheet layout.
    ''' </summary>
    Private Sub Relatorio_PJ()
        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        Select Case MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title)
                            Case MsgBoxResult.Yes
                                Gravar(0)
                        End Select
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            System.Windows.Forms.Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            Ds_Formula_Relatorio = "{SEL_ENTIDADES.CD_ENTIDADE} = " & lbl_Cod.Text
            Centra_Relatorio("rel_Ficha_Cadastral_PJ.lay", "FICHA CADASTRAL.", "Ficha Cadastral", False, 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The state of the Edit button is the gate, so calling this while the button is disabled
    ''' changes nothing.
    ''' </summary>
    Private Sub Alterar()
        Try
            If Not btn_Editar.Enabled Then Exit Sub

            Controla_Botoes(3)

            ' Focus moves only when the code box is enabled. Calling Focus on a disabled control
            ' has no effect.
            If txt_Codigo.Enabled Then
                txt_Codigo.Focus()
            End If

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A saved record is reloaded from the database through Localizar, which drops any unsaved
    ''' edits. An unsaved entry is reset and returned to new-entry mode.
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(lbl_Cod.Text) Then
                Codigo_Pesquisado = lbl_Cod.Text
                Localizar()
            Else
                Type_Cast(Me)
                Controla_Botoes(1)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing happens unless Delete is enabled. A saved record asks for confirmation, with No as
    ''' the default button, and then deletes its rows. An unsaved entry only asks whether to drop
    ''' the entry.
    ''' </summary>
    Private Sub Excluir()
        Try
            If Not btn_Excluir.Enabled Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            System.Windows.Forms.Application.DoEvents()

            'Verifica se o Registro foi Gravado... Nr do Lancamento foi Preenchido.            
            If IsNumeric(lbl_Cod.Text) Then
                Select Case MsgBox("Confirma Exclusão do Cliente : " & txt_Entidade.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title)
                    Case MsgBoxResult.No
                        Exit Sub
                End Select

                Loading_Inicia()

                'Deleta Dados dos Arquivos Anexados
                Deleta_Dados("TBL_BIBLIOTECA_DOCUMENTOS", "(DS_FORM = '" & Me.Name & "' AND CD_REFERENCIA = " & lbl_Cod.Text & ")")

                'Deleta o Cabecalho do Cliente
                Deleta_Dados("TBL_ENTIDADES", "(CD_ENTIDADE = " & lbl_Cod.Text & ")")

                Loading_Fim()
            Else
                Select Case MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title)
                    Case MsgBoxResult.No
                        Exit Sub
                End Select
            End If

            ' Both paths end in Novo(2), which resets the form after a delete or a dropped entry.
            Novo(2)

            If txt_Codigo.Enabled Then
                txt_Codigo.Focus()
            End If

            frm_Principal.st_Status.Text = "Pronto."

            ' The error marks are cleared so warnings from the removed record don't remain on the
            ' blank form.
            frm_Principal.ErrorProvider.Clear()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
