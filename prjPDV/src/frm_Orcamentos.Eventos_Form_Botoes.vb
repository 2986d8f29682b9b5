' Handles the keyboard shortcuts and toolbar buttons of the quote (DAV) form. Each button sends
' its configured key with SendKeys instead of calling an action directly, so buttons and keys
' share the same KeyDown branches. Save, edit, delete and cancel on a stored quote are first
' checked against TBL_PDV for a linked fiscal receipt and against the two print flags in
' TBL_ORCAMENTOS, and any hit stops the action. The current record code is read from lbl_Cod.Text.
' Records are handed between forms through Variaveis.Codigo_Pesquisado, Variaveis.frm_Nome and
' Variaveis.frm_Chamou before Localizar runs.
Imports ADODB
Imports nMivorio.Design.Banco.Acesso.Consultas
Imports nMivorio.Design.Criptografia
Imports nMivorio.Design.Funcoes
Imports nMivorio.Design.Textos.Conversao
Imports nMivorio.Design.Utilitarios
Imports jalneMex
Imports TalneTix.BD.Funcao
Imports TalneTix.BD.Procedimento
Imports TalneTix.Design.Metodos

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form


#Region "Frm_Events"
    ''' <summary>
    ''' Compares the pressed key with the key codes configured in Variaveis, so the shortcuts are
    ''' not fixed in this form. Every branch also requires Shift to be up. Setting e.Handled to
    ''' False leaves the key open to further processing.
    ''' </summary>
    Private Sub frm_Orcamentos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Holds the fiscal receipt lookup result and is shared by the save, edit, delete and
            ' cancel branches.
            Dim Nr_Cupom_Fiscal = ""

            If e.KeyCode = Variaveis.Cd_Novo And e.Shift = False Then
                e.Handled = False
                Novo(0)

                ' The code box gets focus only if Novo left it enabled.
                If txt_Codigo.Enabled Then txt_Codigo.Focus()
            ElseIf e.KeyCode = Variaveis.Cd_Salvar And e.Shift = False Then
                e.Handled = False

                ' The guards run only when lbl_Cod holds a numeric code, meaning a stored record
                ' is shown. For a record that was never saved, lbl_Cod is not numeric, so Gravar
                ' runs with no lookup.
                If IsNumeric(lbl_Cod.Text) Then
                    'BUSCA NUMERO DE CUPOM FISCAL, CASO EXISTA.
                    Nr_Cupom_Fiscal = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)
                    ' A numeric value means a row in TBL_PDV already points to this quote through
                    ' CD_DAV. In that case the save is refused.
                    If IsNumeric(Nr_Cupom_Fiscal) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." &
                               vbNewLine & "Cupom Fiscal Nr.: " & Nr_Cupom_Fiscal,
                               MsgBoxStyle.Exclamation,
                               My.Application.Info.Title)

                        ' Loads the stored record again so the screen drops the blocked changes.
                        ' Codigo_Pesquisado is set before Localizar, the same hand-off that Shown
                        ' uses.
                        If IsNumeric(lbl_Cod.Text) Then
                            Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    Else
                        ' DoEvents lets the status bar repaint before the blocking database read.
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()
                        ' The returned field is tested directly as a Boolean. A true
                        ' X_IMPRIMIU_DAV, set once the quote was printed by the ECF, stops the
                        ' save.
                        If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False) Then
                            MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()
                        ' The non-fiscal printer flag also ends the handler before Gravar,
                        ' although the message does not say the change is refused.
                        If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False) Then
                            MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
                End If

                ' Reached only when none of the checks above exited.
                Gravar(0)
            ElseIf e.KeyCode = Variaveis.Cd_Pesquisar And e.Shift = False Then
                e.Handled = False

                ' Before opening the search, the user is offered a save only if their permission
                ' row allows changes and the Edit button is disabled.
                If TbPermissoes.Fields("X_ALTERAR").Value = True AndAlso btn_Editar.Enabled = False Then
                    'VERIFICA SE O CADASTRO FOI ALTERADO E DÁ OPÇÃO DE GAVAR.
                    If Funcoes.Verifica_Localizar(lbl_Cod.Text, "TBL_ORCAMENTOS", "CD_ORCAMENTO", 0) Then
                        ' DefaultButton2 makes No the default, so pressing Enter does not save by
                        ' accident.
                        If MsgBox("Salvar Registro?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, MsgBoxStyle), My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Gravar(0)
                        Else
                            ' Clears validation marks on No, so the ErrorProvider test below does
                            ' not abort the search because of a refused save.
                            frm_Principal.ErrorProvider.Clear()
                        End If
                    End If
                End If

                ' If marks remain, for example because Gravar failed validation, the search is
                ' cancelled and the unsaved data stays on screen.
                If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then Exit Sub

                ' frm_Nome tells the search form which screen called it. Localizar then loads the
                ' record chosen there.
                Variaveis.frm_Nome = Name
                Call Centra_Pesquisa(frm_PesqOrcamentos, "frm_Orcamentos")
                Call Localizar()
            ElseIf e.KeyCode = Variaveis.Cd_Imprimir And e.Shift = False Then
                e.Handled = False

                ' Report layout 5 prints the DAV document, and every other value falls back to
                ' Relatorio(0). For example, 3 runs Relatorio(0).
                Select Case Nr_Relatorio_Padrao
                    Case Is = 5
                        Relatorio_DAV()
                    Case Else
                        Relatorio(0)
                End Select
            ElseIf e.KeyCode = Variaveis.Cd_Editar And e.Shift = False Then
                e.Handled = False
                ' Same receipt and print checks as the save branch, so an edit can only start on a
                ' quote that was not sold or printed.
                If IsNumeric(lbl_Cod.Text) Then
                    'BUSCA NUMERO DE CUPOM FISCAL, CASO EXISTA.
                    Nr_Cupom_Fiscal = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(Nr_Cupom_Fiscal) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." &
                               vbNewLine & "Cupom Fiscal Nr.: " & Nr_Cupom_Fiscal,
                               MsgBoxStyle.Exclamation,
                               My.Application.Info.Title)

                        If IsNumeric(lbl_Cod.Text) Then
                            Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()
                        If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False) Then
                            MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()
                        If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False) Then
                            MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
                End If

                Call Alterar()
            ElseIf e.KeyCode = Variaveis.Cd_Excluir And e.Shift = False Then
                ' When X_PDV is true, deletion is refused before any lookup. This path never
                ' resets e.Handled.
                If X_PDV = True Then
                    MsgBox("EXCLUSÃO DE DADOS BLOQUEADA DE ACORDO COM A LEGISLAÇÃO DO PAF-ECF!" & vbNewLine &
                           "[Requisito VI do Roteiro PAF-ECF]", MsgBoxStyle.Exclamation,
                           My.Application.Info.Title)
                    Exit Sub
                End If

                e.Handled = False
                ' Deleting uses the same checks, so a quote tied to a receipt or a print is kept
                ' even when X_PDV is false.
                If IsNumeric(lbl_Cod.Text) Then
                    'BUSCA NUMERO DE CUPOM FISCAL, CASO EXISTA.
                    Nr_Cupom_Fiscal = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(Nr_Cupom_Fiscal) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." &
                               vbNewLine & "Cupom Fiscal Nr.: " & Nr_Cupom_Fiscal,
                               MsgBoxStyle.Exclamation,
                               My.Application.Info.Title)

                        If IsNumeric(lbl_Cod.Text) Then
                            Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()
                        If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False) Then
                            MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()
                        If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False) Then
                            MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
                End If

                Call Excluir()
            ElseIf e.KeyCode = Variaveis.Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                ' Cancel is also blocked for a receipted or printed quote. The screen is reloaded
                ' instead, but only in the receipt case.
                If IsNumeric(lbl_Cod.Text) Then
                    'BUSCA NUMERO DE CUPOM FISCAL, CASO EXISTA.
                    Nr_Cupom_Fiscal = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(Nr_Cupom_Fiscal) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." &
                               vbNewLine & "Cupom Fiscal Nr.: " & Nr_Cupom_Fiscal,
                               MsgBoxStyle.Exclamation,
                               My.Application.Info.Title)

                        If IsNumeric(lbl_Cod.Text) Then
                            Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()
                        If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False) Then
                            MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()
                        If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False) Then
                            MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
                End If

                ' Focus moves to the code box before Cancelar runs.
                If txt_Codigo.Enabled Then txt_Codigo.Focus()

                Call Cancelar()

            ElseIf e.KeyCode = Variaveis.Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Shows information for TBL_ORCAMENTOS and the SEL_ORCAMENTOS object through the
                ' shared Informacao_Tabelas routine.
                Call Informacao_Tabelas(Me, "TBL_ORCAMENTOS", "SEL_ORCAMENTOS")
            ElseIf e.KeyCode = Variaveis.Cd_Sair And e.Shift = False Then
                e.Handled = False
                Call Me.Close()
            End If
        Catch Ex As Exception
            ' Every failure in the handler goes to Trata_Erros with the message, the method name
            ' and the form name, so no exception leaves the event.
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Orcamentos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press is delegated to the shared Enter_Tab routine.
            Call Enter_Tab(Me, e)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Runs after the form first appears. A caller that wants a record opened must set frm_Nome to
    ''' CHAMOU_CADASTRO and Codigo_Pesquisado before showing the form.
    ''' </summary>
    Private Sub frm_Orcamentos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            'BUSCA A ORIGEM DO FORMULÁRIO... NOME A RECEBER É EXATAMENTE O NOME DO CHAMADOR... SENDO ASSIM... 
            'USAR NA PROGRMAÇÃO DO CHAMADO ESTA INFORMAÇÃO É OBRIGATÓRIO.
            Select Case Variaveis.frm_Nome
                Case Is = "CHAMOU_CADASTRO"
                    'BUSCA O CÓDIGO PESQUISADO CASO O FORMULÁRIO DE EXECUÇÃO SEJA CHAMADO PARA EDIÇÃO... 
                    If Variaveis.Codigo_Pesquisado > 0 Then
                        Call Localizar()
                        Exit Sub
                    End If
            End Select
            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Frm_Buttons"
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            ' The braces make SendKeys treat the name from Busca_Descricao_Tecla as a special key,
            ' such as {F2}, instead of typing its letters. The resulting key goes through the
            ' KeyDown branch for Cd_Novo.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Novo) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            ' Sends the edit key, so the receipt and print checks in KeyDown apply to the button
            ' too.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Editar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            ' Sends the delete key, so the X_PDV block and the receipt checks also stop a click.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Excluir) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            ' Records this form as the caller in frm_Chamou before the search key is sent. KeyDown
            ' then sets frm_Nome as well.
            Variaveis.frm_Chamou = Name
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Pesquisar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click

    End Sub
    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            ' Sends the save key, so a click passes the same checks before Gravar.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Salvar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            ' Sends the cancel key, so the KeyDown guards also apply to a click.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Cancelar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            ' Sends the help key configured in Variaveis.Cd_Ajuda.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Ajuda) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            ' Sends the table information key, which KeyDown routes to Informacao_Tabelas.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_InfoTab) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' Sends the exit key, so closing goes through the KeyDown branch that calls Me.Close.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Sair) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

End Class
