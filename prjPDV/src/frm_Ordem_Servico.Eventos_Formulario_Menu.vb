' Handles the service-order screen's keyboard commands, its window lifecycle, and a
' database-evaluated consumption formula. Every toolbar button sends its configured function key
' through SendKeys, so mouse and keyboard both reach the single KeyDown dispatcher. The dispatcher
' runs the new, save, search, edit, delete, cancel, info and exit actions. Before saving, editing,
' deleting or cancelling a stored order, it refuses if a fiscal receipt or either print flag is
' linked to that order. Closing the window calls Set_Registro_Bloqueado on TbOrdem_Servico before
' the shared recordsets are closed and released, and the first Shown event can load an order
' requested by another screen.
Imports ADODB
Imports prj_PDV.Procedures
Imports prj_PDV.Funcoes
Imports prj_PDV.ConexaoBd
Imports prj_PDV.Variaveis


Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    Private Function Get_Regra_Consumo_Sem_Tabela(Cod_Material As String, Ds_Regra As String, Nr_Quantidade As String) As String

        Get_Regra_Consumo_Sem_Tabela = Nr_Quantidade

        Try

            ' These are strings initialised from 0, so each holds "0" until the query fills it. A
            ' missing material or a NULL column therefore puts 0 into the formula rather than an
            ' empty gap.
            Dim Nr_Largura As String = 0
            Dim Nr_Altura As String = 0
            Dim Nr_IndiceCalcQuantidadePeso As String = 0
            Dim Nr_Comprimento As String = 0
            Dim Nr_Densidade As String = 0
            Dim Nr_Espessura As String = 0
            Dim Nr_Indice As String = 0

            ' Nothing below assigns these three, so their placeholders are always replaced by "0".
            Dim Nr_Quantidade_Tabela As String = 0
            Dim Nr_Altura_Item As String = 0
            Dim Nr_Largura_Item As String = 0

            Dim Select_Sql As String = String.Empty

            Dim TbRecordSet As New Recordset
            With TbRecordSet
                .ActiveConnection = CnBanco
                .CursorLocation = Global.ADODB.CursorLocationEnum.adUseClient
            End With

            ' Cod_Material is concatenated unquoted, so it must be numeric text for the WHERE
            ' clause to parse.
            Select_Sql = "SELECT NR_LARGURA, NR_ALTURA, NR_INDICE_CALCULO_QUANTIDADE_PESO, NR_COMPRIMENTO, NR_DENSIDADE, NR_ESPESSURA, NR_INDICE FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & Cod_Material & ")"
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbRecordSet, Select_Sql)
            Select_Sql = String.Empty

            ' The client-side cursor set above makes RecordCount reliable. With no row, every
            ' product value stays "0".
            If TbRecordSet.RecordCount > 0 Then
                If Not IsDBNull(TbRecordSet.Fields("NR_LARGURA").Value) Then Nr_Largura = TbRecordSet.Fields("NR_LARGURA").Value
                If Not IsDBNull(TbRecordSet.Fields("NR_ALTURA").Value) Then Nr_Altura = TbRecordSet.Fields("NR_ALTURA").Value
                If Not IsDBNull(TbRecordSet.Fields("NR_INDICE_CALCULO_QUANTIDADE_PESO").Value) Then Nr_IndiceCalcQuantidadePeso = TbRecordSet.Fields("NR_INDICE_CALCULO_QUANTIDADE_PESO").Value
                If Not IsDBNull(TbRecordSet.Fields("NR_COMPRIMENTO").Value) Then Nr_Comprimento = TbRecordSet.Fields("NR_COMPRIMENTO").Value
                If Not IsDBNull(TbRecordSet.Fields("NR_DENSIDADE").Value) Then Nr_Densidade = TbRecordSet.Fields("NR_DENSIDADE").Value
                If Not IsDBNull(TbRecordSet.Fields("NR_ESPESSURA").Value) Then Nr_Espessura = TbRecordSet.Fields("NR_ESPESSURA").Value
                If Not IsDBNull(TbRecordSet.Fields("NR_INDICE").Value) Then Nr_Indice = TbRecordSet.Fields("NR_INDICE").Value
            End If
            TbRecordSet.Close()

            TbRecordSet = Nothing

            ' Replace compares case-sensitively by default, so a placeholder written in a
            ' different case stays in the rule and reaches the SQL as-is.
            Ds_Regra = Replace(Ds_Regra, "@NR_QUANTIDADE_TABELA", Nr_Quantidade_Tabela)
            Ds_Regra = Replace(Ds_Regra, "@NR_ALTURA_ITEM", Nr_Altura_Item)
            Ds_Regra = Replace(Ds_Regra, "@NR_LARGURA_ITEM", Nr_Largura_Item)
            Ds_Regra = Replace(Ds_Regra, "@NR_LARGURA_PRODUTO", Nr_Largura)
            Ds_Regra = Replace(Ds_Regra, "@NR_ALTURA_PRODUTO", Nr_Altura)
            Ds_Regra = Replace(Ds_Regra, "@NR_INDICE_PESO_PRODUTO", Nr_IndiceCalcQuantidadePeso)
            Ds_Regra = Replace(Ds_Regra, "@NR_COMPRIMENTO_PRODUTO", Nr_Comprimento)
            Ds_Regra = Replace(Ds_Regra, "@NR_DENSIDADE_PRODUTO", Nr_Densidade)
            Ds_Regra = Replace(Ds_Regra, "@NR_ESPESSURA_PRODUTO", Nr_Espessura)
            Ds_Regra = Replace(Ds_Regra, "@NR_INDICE_PRODUTO", Nr_Indice)

            ' DoEvents lets the status text repaint before the evaluation query blocks the UI
            ' thread.
            frm_Principal.st_Status.Text = "Aguarde... Calculando Tabela Consumo Ficha Técnica."
            System.Windows.Forms.Application.DoEvents()

            Dim TbRecordSetAux As New Recordset
            With TbRecordSetAux
                .ActiveConnection = CnBanco
                .CursorLocation = Global.ADODB.CursorLocationEnum.adUseClient
            End With

            ' Commas are turned into dots so that decimal values written with a comma separator
            ' become valid SQL numbers. This affects every comma in the rule, not only those in
            ' substituted values. The expression is computed once per row of
            ' TBL_MATERIAIS_TABELA_CONSUMO_ITENS.
            Select_Sql = "SELECT " & Replace(Ds_Regra, ",", ".") & " AS NR_CALCULO FROM DBO.TBL_MATERIAIS_TABELA_CONSUMO_ITENS"
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbRecordSetAux, Select_Sql)
            Select_Sql = String.Empty

            ' Only the first row's NR_CALCULO is read. If that table has no rows, the incoming
            ' quantity is returned unchanged.
            If TbRecordSetAux.RecordCount > 0 Then
                Nr_Quantidade = TbRecordSetAux.Fields("NR_CALCULO").Value
            End If
            TbRecordSetAux.Close()

            TbRecordSetAux = Nothing

            Return Nr_Quantidade

        Catch ex As Exception
            ' On any failure the error is reported and the caller still gets Nr_Quantidade. That
            ' is the quantity passed in, unless the evaluated value had already replaced it before
            ' the failure.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Return Nr_Quantidade
        End Try

    End Function

    Private Sub Gera_Ordem_Producao()

        Try

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Cleanup runs in a fixed order. The call on TbOrdem_Servico comes first while that recordset
    ''' is still open, then each shared recordset is closed and released, and the main window's
    ''' labels are reset.
    ''' </summary>
    Private Sub frm_Ordem_Servico_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try

            Set_Registro_Bloqueado(True, 0, TbOrdem_Servico, Me)

            ' State 1 is adStateOpen. ADO raises an error when Close is called on a recordset that
            ' is not open, so each close is guarded.
            If TbOrdem_Servico.State = 1 Then
                TbOrdem_Servico.Close()
            End If
            TbOrdem_Servico = Nothing

            If TbOrdem_Servico_Total.State = 1 Then
                TbOrdem_Servico_Total.Close()
            End If
            TbOrdem_Servico_Total = Nothing

            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            ' The main window's status and product labels go back to the idle text, and DoEvents
            ' repaints them before the form is released.
            frm_Principal.st_Status.Text = "PRONTO."
            frm_Principal.lbl_Produto.Text = "PRONTO."
            System.Windows.Forms.Application.DoEvents()

            Libera_Form(Me)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Central command dispatcher. Each branch matches one configurable key code and ignores the
    ''' key when Shift is held. The toolbar buttons below arrive here through SendKeys.
    ''' </summary>
    Private Sub frm_Ordem_Servico_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            Dim Codigo As String = ""

            ' For a new record, Novo runs first, and focus moves to txt_Codigo only if that field
            ' ended up enabled.
            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                Novo(0)

                If txt_Codigo.Enabled = True Then
                    txt_Codigo.Focus()
                End If

            ElseIf e.KeyCode = Cd_Salvar And e.Shift = False Then
                e.Handled = False

                ' Three checks run in order and apply only when lbl_Cod holds a numeric code, so a
                ' record never saved skips them. A TBL_PDV row with a numeric NR_CUPOM_FISCAL for
                ' this order blocks the action. So does a true X_IMPRIMIU_DAV, then a true
                ' X_IMPRIMIU_DAV_NAO_FISCAL. Only when all three pass does the action run.
                If IsNumeric(lbl_Cod.Text) Then
                    Codigo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(Codigo) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Codigo, vbExclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) Then
                            ' When a receipt is linked, the stored order is shown again through
                            ' Codigo_Pesquisado and Localizar before leaving.
                            Codigo_Pesquisado = lbl_Cod.Text
                            Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        ' CBool throws if the returned text cannot be converted to a Boolean. The
                        ' Catch then reports it, and the action does not run.
                        If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                            Exit Sub
                        Else
                            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                            System.Windows.Forms.Application.DoEvents()
                            If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)) Then
                                MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                ' Gravar is reached only when the code is not numeric or none of the three checks
                ' matched.
                Gravar(0)

            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False

                ' If the user may edit, btn_Editar is disabled, and Verifica_Localizar accepts the
                ' current code, the user is asked whether to save before searching. TbPermissoes
                ' must be open on a row here, or the read fails into the Catch.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If Verifica_Localizar(lbl_Cod.Text, "TBL_ORDEM_SERVICO", "CD_ORDEM", 0) Then
                            ' DefaultButton2 makes No the default, so pressing Enter discards
                            ' instead of saving.
                            Dim Msg As MsgBoxResult = MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title)
                            If Msg = vbYes Then
                                Gravar(0)
                            Else
                                ' Answering No clears the error marks so that the
                                ' Verifica_ErrorProvider test below does not stop the search.
                                frm_Principal.ErrorProvider.Clear()
                            End If
                        End If

                    End If

                End If

                ' When Verifica_ErrorProvider returns True, the search window is not opened.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then Exit Sub

                ' frm_Nome is set to this form's name before the search window opens, as the
                ' lookup buttons do with their own suffixes.
                frm_Nome = Me.Name

                Centra_Pesquisa(frm_PesqOrdem_Servico,
                                       "frm_Ordem_Servico")
                ' Localizar runs after the search window returns.
                Localizar()

            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then
                e.Handled = False

                ' Edit uses the same three checks as save and calls Alterar only when none of them
                ' matched.
                If IsNumeric(lbl_Cod.Text) Then
                    Codigo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(Codigo) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Codigo, vbExclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) Then
                            Codigo_Pesquisado = lbl_Cod.Text
                            Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                            Exit Sub
                        Else
                            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                            System.Windows.Forms.Application.DoEvents()
                            If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)) Then
                                MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                Alterar()

            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False

                ' Delete applies the same checks before Excluir. Here the receipt lookup passes
                ' Me.Name as the second argument, where the other branches pass an empty string.
                If IsNumeric(lbl_Cod.Text) Then
                    Codigo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(Codigo) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Codigo, vbExclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) Then
                            Codigo_Pesquisado = lbl_Cod.Text
                            Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                            Exit Sub
                        Else
                            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                            System.Windows.Forms.Application.DoEvents()
                            If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)) Then
                                MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                Excluir()

            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False

                ' Cancel applies the same checks. Focus moves to txt_Codigo before Cancelar runs,
                ' not after.
                If IsNumeric(lbl_Cod.Text) Then
                    Codigo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(Codigo) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Codigo, vbExclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) Then
                            Codigo_Pesquisado = lbl_Cod.Text
                            Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                            Exit Sub
                        Else
                            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                            System.Windows.Forms.Application.DoEvents()
                            If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)) Then
                                MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                If txt_Codigo.Enabled = True Then
                    txt_Codigo.Focus()
                End If

                Cancelar()

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Shows information about the TBL_ORDEM_SERVICO table and the SEL_ORDEM_SERVICO
                ' view for this form.
                Informacao_Tabelas(Me, "TBL_ORDEM_SERVICO", "SEL_ORDEM_SERVICO")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                ' Closing raises FormClosed, which performs the cleanup above.
                Me.Close()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub frm_Ordem_Servico_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Every key press on the form passes through Enter_Tab. The per-field KeyPress filters
            ' handle their own controls.
            Enter_Tab(Me, e)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Each button sends its key's description wrapped in braces, the SendKeys syntax for a named
    ''' key, so the click takes the same path through KeyDown as the key itself.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As System.Object,
                               e As System.EventArgs) Handles btn_Novo.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Editar_Click(sender As System.Object,
                                 e As System.EventArgs) Handles btn_Editar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Excluir_Click(sender As System.Object,
                               e As System.EventArgs) Handles btn_Excluir.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Pesquisar_Click(sender As System.Object,
                                     e As System.EventArgs) Handles btn_Pesquisar.Click

        Try

            ' frm_Chamou is set to this form's name before the search key is sent, so it is
            ' already set when KeyDown opens the search.
            frm_Chamou = Me.Name

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Salvar_Click(sender As System.Object,
                                 e As System.EventArgs) Handles btn_Salvar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Ajuda_Click(sender As System.Object,
                               e As System.EventArgs) Handles btn_Ajuda.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Informacao_Click(sender As System.Object,
                                    e As System.EventArgs) Handles btn_Informacao.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Sair_Click(sender As System.Object,
                              e As System.EventArgs) Handles btn_Sair.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' On first show, a positive Codigo_Pesquisado loads that order when frm_Chamou or frm_Nome
    ''' equals "CHAMOU_CADASTRO". A zero or negative code loads nothing.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Try

            If frm_Chamou = "CHAMOU_CADASTRO" AndAlso Codigo_Pesquisado > 0 Then
                Localizar()
            End If

            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Localizar()
                    End If
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

End Class
