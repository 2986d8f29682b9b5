' Create, load, save and delete one SAT network configuration row through the shared ADODB
' recordset TbConfiguracoes. Gravar validates the form and writes it into that recordset, then
' reloads the row with Localizar and transmits it; Localizar reopens the recordset and copies the
' row into the controls. Novo and Excluir reset the form, while Cancelar reloads the shown record
' or clears the form. A numeric lbl_Cod.Text marks a record that already exists, and
' Codigo_Pesquisado must be set before Localizar runs, because Localizar reads it and then clears
' it.
Imports ADODB

Partial Public Class frm_Interface_Rede
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Throws away unsaved edits: a saved record is read back from the database, and an unsaved one
    ''' is cleared with the same Type_Cast and Controla_Botoes(1) pair that Novo uses.
    ''' </summary>
    Private Sub Cancelar()

        Try

            If IsNumeric(lbl_Cod.Text) Then

                ' Setting the code makes Localizar search by ID instead of by the session's
                ' empresa and filial.
                Codigo_Pesquisado = CLng(lbl_Cod.Text)
                Localizar()
                ' Localizar calls Loading_Fim itself only when nothing is found, so the loading
                ' indicator it started is closed here.
                Call Loading_Fim()

            Else

                Call Type_Cast(Me)
                Call Controla_Botoes(1)

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
    Private Sub Excluir()

        Try

            ' The button's Enabled state acts as the gate, so calling this while Excluir is
            ' disabled does nothing.
            If Me.btn_Excluir.Enabled = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            ' DoEvents repaints the status bar before the prompt and the blocking database work.
            Application.DoEvents()

            ' Without a numeric code the form holds a new entry that was never saved, so nothing
            ' is deleted and the entry is only discarded once the user confirms.
            If IsNumeric(Me.lbl_Cod.Text) Then

                ' DefaultButton2 makes No the default answer, so pressing Enter does not delete.
                If MsgBox("Confirma Exclusão da Configuração de Rede SAT: " & Me.lbl_Cod.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                Call Loading_Inicia()

                ' Passes the table, its key column and the shown code to Deleta_RegTabela.
                Call Deleta_RegTabela("DBO.TBL_SAT_CONFIGURACOES_REDE", "CD_ID", CLng(Me.lbl_Cod.Text))

                Call Loading_Fim()

            Else

                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            End If

            ' Comando 2 closes the recordset and skips the save prompt that Comando 0 would show.
            Call Novo(2)

            If Me.txt_Empresa.Enabled Then Me.txt_Empresa.Focus()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub Gravar(ByVal Comando As Byte)

        Try

            If Me.btn_Salvar.Enabled = False Then Exit Sub

            ' SendKeys only queues the TAB, and the DoEvents below processes it, so focus leaves
            ' the current control and its handlers run before the checks.
            SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            'Critica dos Campos
            If Not IsNumeric(Me.txt_Empresa.Text) Then Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Empresa, "Código da Empresa é Obrigatória.")
            If Not IsNumeric(Me.txt_Filial.Text) Then Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Filial, "Código da Filial é Obrigatória.")

            ' If any control is flagged, the user is warned, the flagged field gets focus and the
            ' save stops before the database is touched.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Seta_Foco_Erro(frm_Principal.ErrorProvider, Me) : Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Call Loading_Inicia()

            With TbConfiguracoes

                ' When the recordset is closed, opening it filtered on CD_ID = 0 gives a target
                ' for AddNew. When it is open, it still holds the row Localizar loaded from the
                ' SEL_SAT_CONFIGURACOES_REDE view, and the assignments below edit that row.
                If .State = ObjectStateEnum.adStateClosed Then
                    Dim StrSQL As String = "SELECT * FROM DBO.TBL_SAT_CONFIGURACOES_REDE WHERE (CD_ID = 0)"
                    .Open(StrSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    StrSQL = String.Empty
                End If

                ' CD_USUARIO is set only when the row is created, while CD_USUARIOAT below is
                ' overwritten on every save.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If

                .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                .Fields("CD_FILIAL").Value = txt_Filial.Text

                ' Combo positions are stored as codes and Localizar restores them with
                ' SelectedIndex, so the item order in these combos must stay stable.
                .Fields("CD_TIPO_INTERFACE").Value = cmb_TipoInterface.SelectedIndex
                .Fields("CD_TIPO_REDE").Value = cmb_TipoRedeLan.SelectedIndex

                ' Text that is blank or only spaces becomes NULL; any other text is stored as
                ' typed, without trimming.
                .Fields("DS_REDE_WIFI").Value = IIf(Trim(txt_NomeRedeSemFio.Text) <> "", txt_NomeRedeSemFio.Text, DBNull.Value)
                ' Index 0 is saved as NULL. Other choices are saved as display text, which
                ' Localizar restores through SelectedItem, so the text must match an item.
                .Fields("DS_TIPO_SEGURANCA_WIFI").Value = IIf(cmb_TipoSeguranca.SelectedIndex > 0, cmb_TipoSeguranca.Text, DBNull.Value)
                .Fields("DS_SENHA_WIFI").Value = IIf(Trim(txt_SenhaWifi.Text) <> "", txt_SenhaWifi.Text, DBNull.Value)

                .Fields("DS_IP_REDE").Value = IIf(Trim(txt_EnderecoIP.Text) <> "", txt_EnderecoIP.Text, DBNull.Value)
                .Fields("DS_MASCARA_REDE").Value = IIf(Trim(txt_MascaraSubRede.Text) <> "", txt_MascaraSubRede.Text, DBNull.Value)
                .Fields("DS_GATEWAY_PADRAO").Value = IIf(Trim(txt_GatewayPadrao.Text) <> "", txt_GatewayPadrao.Text, DBNull.Value)
                .Fields("DS_DNS_PREFERENCIAL").Value = IIf(Trim(txt_DNSPreferencial.Text) <> "", txt_DNSPreferencial.Text, DBNull.Value)
                .Fields("DS_DNS_ALTERNATIVO").Value = IIf(Trim(txt_DNSAlternativo.Text) <> "", txt_DNSAlternativo.Text, DBNull.Value)

                .Fields("DS_USUARIO_REDE").Value = IIf(Trim(txt_UsuarioRede.Text) <> "", txt_UsuarioRede.Text, DBNull.Value)
                .Fields("DS_SENHA_REDE").Value = IIf(Trim(txt_SenhaRedeLan.Text) <> "", txt_SenhaRedeLan.Text, DBNull.Value)

                .Fields("CD_TIPO_PROXY").Value = cmb_Proxy.SelectedIndex
                .Fields("DS_IP_PROXY").Value = IIf(Trim(txt_IPProxy.Text) <> "", txt_IPProxy.Text, DBNull.Value)
                ' The port is saved only when it is numeric: "8080" is kept, while "abc" or an
                ' empty box becomes NULL.
                .Fields("CD_PORTA_PROXY").Value = IIf(IsNumeric(txt_PortaProxy.Text), txt_PortaProxy.Text, DBNull.Value)
                .Fields("DS_USUARIO_PROXY").Value = IIf(Trim(txt_UsuarioProxy.Text) <> "", txt_UsuarioProxy.Text, DBNull.Value)
                .Fields("DS_SENHA_PROXY").Value = IIf(Trim(txt_SenhaProxy.Text) <> "", txt_SenhaProxy.Text, DBNull.Value)

                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                ' The update timestamp comes from Busca_DataHora_Servidor(4), not from the local
                ' clock.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                .Update()

            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' A new row has no code yet, so the generated identity is fetched with Busca_Identity
            ' and shown in both code controls.
            If Not IsNumeric(lbl_Cod.Text) Then
                lbl_Cod.Text = Busca_Identity("DBO.TBL_SAT_CONFIGURACOES_REDE")
                txt_Codigo.Text = lbl_Cod.Text
            End If

            ' Reloading by ID refreshes the fields that only the view supplies, such as login
            ' names and dates.
            Codigo_Pesquisado = CLng(lbl_Cod.Text)

            Localizar()

            Call Loading_Fim()

            'Transmitir Arquivo de Configuração
            Call TransmitirConfiguracao(lbl_Cod.Text)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            ' Discards pending field edits so the shared recordset is not left half-written after
            ' a failure.
            If TbConfiguracoes.State = ObjectStateEnum.adStateOpen Then TbConfiguracoes.CancelUpdate()

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
    Private Sub Localizar()

        Try

            Call Type_Cast(Me)

            ' Type_Cast has already run, so with no recordset object the form is left as Type_Cast
            ' set it.
            If TbConfiguracoes Is Nothing Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Call Loading_Inicia()

            With TbConfiguracoes

                ' The recordset is closed and reopened with a dynamic, pessimistic cursor, which
                ' keeps the loaded row editable for a later Gravar.
                If .State = ObjectStateEnum.adStateOpen Then .Close()

                Loading.LoadingCircleControl.Active = True

                Dim StrSQL As String

                ' With Codigo_Pesquisado = 0, the configuration for the current Codigo_Empresa and
                ' Codigo_Filial is fetched; with 15, row CD_ID 15 is fetched.
                If Codigo_Pesquisado > 0 Then
                    StrSQL = "SELECT * FROM DBO.SEL_SAT_CONFIGURACOES_REDE WHERE (CD_ID = " & Codigo_Pesquisado & ")"
                Else
                    StrSQL = "SELECT * FROM DBO.SEL_SAT_CONFIGURACOES_REDE WHERE (CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial & ")"
                End If

                .Open(StrSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                ' Resetting the code makes the next call without an explicit code fall back to the
                ' empresa and filial search.
                Codigo_Pesquisado = 0

                StrSQL = String.Empty

                ' With no match, the buttons and controls stay as they were after Type_Cast. When
                ' several rows match, only the first is shown.
                If .RecordCount <= 0 Then Call Loading_Fim() : Exit Sub

                ' Each field is copied only when it passes IsNumeric, IsDBNull or IsDate, so NULL
                ' columns leave their control as Type_Cast set it.
                If IsNumeric(.Fields("CD_ID").Value) Then Me.txt_Codigo.Text = .Fields("CD_ID").Value
                If IsNumeric(.Fields("CD_ID").Value) Then Me.lbl_Cod.Text = .Fields("CD_ID").Value
                If IsNumeric(.Fields("CD_EMPRESA").Value) Then Me.txt_Empresa.Text = .Fields("CD_EMPRESA").Value
                If IsNumeric(.Fields("CD_FILIAL").Value) Then Me.txt_Filial.Text = .Fields("CD_FILIAL").Value

                ' The stored code becomes the combo position again, mirroring the SelectedIndex
                ' that Gravar saves.
                If Not IsDBNull(.Fields("CD_TIPO_INTERFACE").Value) Then Me.cmb_TipoInterface.SelectedIndex = .Fields("CD_TIPO_INTERFACE").Value
                If Not IsDBNull(.Fields("DS_REDE_WIFI").Value) Then Me.txt_NomeRedeSemFio.Text = .Fields("DS_REDE_WIFI").Value
                If Not IsDBNull(.Fields("DS_TIPO_SEGURANCA_WIFI").Value) Then Me.cmb_TipoSeguranca.SelectedItem = .Fields("DS_TIPO_SEGURANCA_WIFI").Value
                If Not IsDBNull(.Fields("DS_SENHA_WIFI").Value) Then Me.txt_SenhaWifi.Text = .Fields("DS_SENHA_WIFI").Value

                If Not IsDBNull(.Fields("CD_TIPO_REDE").Value) Then Me.cmb_TipoRedeLan.SelectedIndex = .Fields("CD_TIPO_REDE").Value
                If Not IsDBNull(.Fields("DS_IP_REDE").Value) Then Me.txt_EnderecoIP.Text = .Fields("DS_IP_REDE").Value
                If Not IsDBNull(.Fields("DS_MASCARA_REDE").Value) Then Me.txt_MascaraSubRede.Text = .Fields("DS_MASCARA_REDE").Value
                If Not IsDBNull(.Fields("DS_GATEWAY_PADRAO").Value) Then Me.txt_GatewayPadrao.Text = .Fields("DS_GATEWAY_PADRAO").Value
                If Not IsDBNull(.Fields("DS_DNS_PREFERENCIAL").Value) Then Me.txt_DNSPreferencial.Text = .Fields("DS_DNS_PREFERENCIAL").Value
                If Not IsDBNull(.Fields("DS_DNS_ALTERNATIVO").Value) Then Me.txt_DNSAlternativo.Text = .Fields("DS_DNS_ALTERNATIVO").Value
                If Not IsDBNull(.Fields("DS_USUARIO_REDE").Value) Then Me.txt_UsuarioRede.Text = .Fields("DS_USUARIO_REDE").Value
                If Not IsDBNull(.Fields("DS_SENHA_REDE").Value) Then Me.txt_SenhaRedeLan.Text = .Fields("DS_SENHA_REDE").Value

                If Not IsDBNull(.Fields("CD_TIPO_PROXY").Value) Then Me.cmb_Proxy.SelectedIndex = .Fields("CD_TIPO_PROXY").Value
                If Not IsDBNull(.Fields("DS_IP_PROXY").Value) Then Me.txt_IPProxy.Text = .Fields("DS_IP_PROXY").Value
                If Not IsDBNull(.Fields("CD_PORTA_PROXY").Value) Then Me.txt_PortaProxy.Text = .Fields("CD_PORTA_PROXY").Value
                If Not IsDBNull(.Fields("DS_USUARIO_PROXY").Value) Then Me.txt_UsuarioProxy.Text = .Fields("DS_USUARIO_PROXY").Value
                If Not IsDBNull(.Fields("DS_SENHA_PROXY").Value) Then Me.txt_SenhaProxy.Text = .Fields("DS_SENHA_PROXY").Value

                If IsDate(.Fields("DT_CADASTRO").Value) Then Me.lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then Me.lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                ' These values come from columns the view adds, not from the configuration table,
                ' and they feed read-only labels.
                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then Me.lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then Me.lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                If Not IsDBNull(.Fields("DS_EMPRESA").Value) Then Me.lbl_Empresa.Text = .Fields("DS_EMPRESA").Value
                If Not IsDBNull(.Fields("DS_FILIAL").Value) Then Me.lbl_Filial.Text = .Fields("DS_FILIAL").Value

                Loading.LoadingCircleControl.Active = False

            End With

            ' Mode 4 is the button state for a loaded record, while Novo and Cancelar use mode 1
            ' for a blank one.
            Call Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."


        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
    ''' <summary>
    ''' Comando 0 is the user's New action. Comando 2 is the reset after Excluir, which closes the
    ''' recordset first.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            If Comando = 0 Then
                If Me.btn_Novo.Enabled = False Then Exit Sub
                ' When Editar is disabled, the form is assumed to be mid-edit, so the user is
                ' offered a save. The inline If makes the exit check run only after Yes, so a
                ' failed save keeps the data on screen, and answering No clears it.
                If Me.btn_Editar.Enabled = False Then If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Gravar(0) : If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            End If

            If Comando = 2 Then
                ' Closing the recordset makes the next Gravar open a fresh one and add a row
                ' instead of editing the deleted one.
                If TbConfiguracoes.State = ObjectStateEnum.adStateOpen Then TbConfiguracoes.Close()
            End If

            ' Type_Cast, Formata_Campos and Controla_Botoes(1) run in this order to present a
            ' blank, editable form.
            Call Type_Cast(Me)
            Call Formata_Campos()
            Call Controla_Botoes(1)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
