' Drives the form's life cycle and its toolbar. Load wires the two note recordsets to CnBanco,
' copies settings from several configuration DataSets into shared flags, decides whether btn_Nota
' shows, and then starts a blank record with Novo(0). Shown refuses to keep the form open when the
' current branch has no active invoice series. Every toolbar button only sends its configured key,
' so all actions pass through the one KeyDown dispatcher. FormClosed closes the recordsets, resets
' the shared total strings and puts the main window's status back to "PRONTO.".
Imports ADODB
Imports nMivorio.Tools
Imports System.ComponentModel
Imports nMivorio.TabOrder

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every close path, both Cd_Sair and the window's own close box, so the shared totals
    ''' never carry over into the next time this form is opened.
    ''' </summary>
    Private Sub frm_Outras_Notas_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' A State of 1 is ADODB's adStateOpen, so only an open recordset is closed. Each
            ' reference is then set to Nothing whether or not it was open.
            If TbNotaEmitida.State = 1 Then TbNotaEmitida.Close()
            TbNotaEmitida = Nothing

            If TbNotaEmitida_Total.State = 1 Then TbNotaEmitida_Total.Close()
            TbNotaEmitida_Total = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            ' CStr(0) stores the text "0", because these shared values are kept as strings and not
            ' as numbers.
            Vl_Pre_Emprego = CStr(0)

            Vl_ICMS_Total_NF = CStr(0)
            Vl_Pis_Total_NF = CStr(0)
            Vl_Cofins_Total_NF = CStr(0)
            Vl_II_Total_NF = CStr(0)
            Vl_Outras_Adicoes = CStr(0)

            frm_Principal.st_Status.Text = "PRONTO."
            frm_Principal.lbl_Produto.Text = "PRONTO."
            ' DoEvents lets the main window repaint the "PRONTO." text before Libera_Form runs.
            System.Windows.Forms.Application.DoEvents()

            Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Single dispatcher for every form action. Each branch needs Shift to be up, so a
    ''' Shift-modified key falls through and nothing happens. The toolbar buttons reach these same
    ''' branches by sending the matching key.
    ''' </summary>
    Private Sub frm_Outras_Notas_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                ' Focus moves to txt_Codigo only after Novo(0) has reset the form, and only if
                ' that field is still enabled.
                Novo(0)
                If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = False Then
                e.Handled = False
                Gravar(0)
            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False

                ' TbPermissoes is filled in Load by Get_Permissao_Usuario. The save prompt below
                ' is offered only when that row grants X_ALTERAR, btn_Editar is disabled and
                ' Verifica_Localizar finds lbl_Cod in TBL_NOTAS_EMITIDAS. If the user answers No,
                ' the error marks are cleared so they do not block the search.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If Verifica_Localizar(lbl_Cod.Text, "TBL_NOTAS_EMITIDAS", "CD_NOTA", 0) = True Then
                            If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                Call Gravar(0)
                            Else
                                frm_Principal.ErrorProvider.Clear()
                            End If
                        End If
                    End If
                End If

                ' Any error still showing on the shared ErrorProvider, including one left by a
                ' failed Gravar above, stops the search before the search form opens.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then Exit Sub

                ' frm_Nome is shared state. Shown reads it later to decide whether to load
                ' Codigo_Pesquisado automatically.
                frm_Nome = Me.Name

                Centra_Pesquisa(frm_PesqOutras_Notas, "frm_Outras_Notas")
                Localizar()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then
                e.Handled = False
                Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                ' Unlike the Novo branch, focus moves before Cancelar runs, not after it.
                If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
                Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                Informacao_Tabelas(Me, "TBL_NOTAS_EMITIDAS", "SEL_NOTAS_EMITIDAS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Outras_Notas_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form goes to Enter_Tab with the form and the event arguments.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "BARRA DE MENU..."
#Region "NOVO"
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        Try
            ' Busca_Descricao_Tecla gives the key name for Cd_Novo, and the braces turn it into
            ' SendKeys syntax. Changing a Cd_ key constant therefore changes both the shortcut and
            ' the button together.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "EDITAR"
    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "EXCLUIR"
    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "PESQUISAR"
    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' frm_Chamou is set only on this button path. Pressing the Cd_Pesquisar key directly
            ' leaves it as it was.
            frm_Chamou = Me.Name
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "GRAVAR"
    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "DESFAZER"
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "AJUDA"
    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            ' Cd_Ajuda has no branch in this form's KeyDown, so this key is handled only if some
            ' other handler acts on it.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "INFORMACAO"
    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "SAIR"
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Runs after Load, so a form that is closed here has already finished all of Load, including
    ''' Novo(0).
    ''' </summary>
    Private Sub frm_Outras_Notas_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' Counts active rows in TBL_EMPRESAS_FILIAIS_SERIE_NOTAS for Codigo_Empresa and
            ' Codigo_Filial. A count of zero or less shows a warning, disposes the form and exits,
            ' so the frm_Nome check below never runs.
            If Busca_Count("TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial & " AND X_ATIVO = 1") <= 0 Then
                MsgBox("Nenhuma Série de Nota Fiscal esta Vinculada para a Filial Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Dispose()
                Exit Sub
            End If

            ' Only "CHAMOU_CADASTRO" triggers an automatic Localizar, and only when
            ' Codigo_Pesquisado is positive. Any other frm_Nome value leaves the blank record that
            ' Novo made.
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then Localizar()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Outras_Notas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The tab-order manager is created outside the Try, so an error while creating it is not
        ' passed to Trata_Erros.
        Dim Ordem As New TabOrderManager(Me)
        Try
            Ordem.SetTabOrder(TabOrderManager.TabScheme.TopLeftToBottomRight)

            ' Ds_Origem_Nota_Devolucao is cleared at the start of each load, so a value from an
            ' earlier use of the form is not reused.
            Ds_Origem_Nota_Devolucao = String.Empty
            Get_Permissao_Usuario(TbPermissoes, Me)

            Dicas_BarraMenu(Me, bar_Menu)
            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            ' Both recordsets share the CnBanco connection and use a client-side cursor. ADO only
            ' accepts CursorLocation on a closed recordset, so these lines must run before
            ' anything opens them.
            TbNotaEmitida.ActiveConnection = CnBanco
            TbNotaEmitida.CursorLocation = CursorLocationEnum.adUseClientBatch
            TbNotaEmitida_Total.ActiveConnection = CnBanco
            TbNotaEmitida_Total.CursorLocation = CursorLocationEnum.adUseClientBatch

            Dim tDados_Config_NFE As New DataSet
            tDados_Config_NFE = Get_Configuracoes_NFE()
            ' Each configuration block reads only row 0 of table 0. It is skipped when that table
            ' is missing or empty, and the related flags then keep their earlier values.
            If tDados_Config_NFE.Tables.Count > 0 Then
                If tDados_Config_NFE.Tables(0).Rows.Count > 0 Then
                    ' CBool and CInt work on the column's ToString. An empty or non-matching value
                    ' throws, the catch below takes over, and the rest of Load is skipped,
                    ' including Novo(0).
                    X_Recepcao_NFE_Eventos = CBool(tDados_Config_NFE.Tables(0).Rows(0)!X_RECEPCAO_NFE_EVENTOS.ToString)
                End If
            End If

            Dim tDados_Config_Fat As New DataSet
            tDados_Config_Fat = Get_Configuracoes_Faturamento()
            If tDados_Config_Fat.Tables.Count > 0 Then
                If tDados_Config_Fat.Tables(0).Rows.Count > 0 Then
                    X_Solicita_MSG_Cancelamento = CBool(tDados_Config_Fat.Tables(0).Rows(0)!X_SOLICITA_MENSAGEM_CANCELAMENTO_NF.ToString)
                    X_Ajustar_Data_Hora_Saida = CBool(tDados_Config_Fat.Tables(0).Rows(0)!X_AJUSTAR_DATA_HORA_SAIDA_AUTOMATICAMENTE.ToString)

                    X_Devolucao_Servicos = CBool(tDados_Config_Fat.Tables(0).Rows(0)!X_DEVOLUCAO_SERVICO.ToString)
                    X_Alertar_Volume_Nota_Esta_Zerado = CBool(tDados_Config_Fat.Tables(0).Rows(0)!X_ALERTAR_VOLUME_NOTA_ESTA_ZERADO.ToString)

                    X_Validar_Melhor_Forma_Pagamento = CBool(tDados_Config_Fat.Tables(0).Rows(0)!X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO_OUTRAS_NF.ToString)
                    X_Alerta_Produto_Inativo_Outras_Notas = CBool(tDados_Config_Fat.Tables(0).Rows(0)!X_ALERTA_PRODUTO_INATIVO_OUTRAS_NOTAS.ToString)

                    txt_SerieNF.Text = tDados_Config_Fat.Tables(0).Rows(0)!CD_SERIE_PADRAO_NF.ToString
                    ' The series text always goes into txt_SerieNF, but Nr_Serie_Padrao_NF is set
                    ' only when it is numeric. The same test decides the validation call at the
                    ' end of Load.
                    If IsNumeric(txt_SerieNF.Text) Then Nr_Serie_Padrao_NF = txt_SerieNF.Text

                    X_Importar_VlFrete_Devolucao = CBool(tDados_Config_Fat.Tables(0).Rows(0)!X_IMPORTAR_FRETE_NF_DEVOLUCAO.ToString)

                    ' The IsDBNull test is applied to the ToString result, which is a string, so
                    ' the assignment always runs. A database null gives an empty Desc_Marca or
                    ' Desc_Especie.
                    If Not IsDBNull(tDados_Config_Fat.Tables(0).Rows(0)!DS_MARCA.ToString) Then Desc_Marca = tDados_Config_Fat.Tables(0).Rows(0)!DS_MARCA.ToString
                    If Not IsDBNull(tDados_Config_Fat.Tables(0).Rows(0)!DS_ESPECIE.ToString) Then Desc_Especie = tDados_Config_Fat.Tables(0).Rows(0)!DS_ESPECIE.ToString

                    Nr_Ind_Pres = CInt(tDados_Config_Fat.Tables(0).Rows(0)!NR_IND_PRES.ToString) 'DOMICILI/AR/PRESENCA/ETC

                    X_Gera_Regra_OBS_Emissao_Entrada = CBool(tDados_Config_Fat.Tables(0).Rows(0)!X_GERA_REGRA_OBS_EMISSAO_ENTRADA.ToString)
                    X_Utiliza_Destino_Operacao = CBool(tDados_Config_Fat.Tables(0).Rows(0)!X_UTILIZA_DESTINO_OPERACAO.ToString)
                End If
            End If

            Dim tDados_Config_Fil As New DataSet
            tDados_Config_Fil = Get_Configuracoes_Filial()
            If tDados_Config_Fil.Tables.Count > 0 Then
                If tDados_Config_Fil.Tables(0).Rows.Count > 0 Then
                    Nr_Regime_Apuracao_Custo = CInt(tDados_Config_Fil.Tables(0).Rows(0)!NR_REGIME_APURACAO_CUSTOS.ToString)
                    Numero_Casas_Decimais_Vl_Unitario = CInt(tDados_Config_Fil.Tables(0).Rows(0)!NR_CASAS_DECIMAIS_VALOR_UNITARIO.ToString)
                End If
            End If
            Dim tDados_Config_Padrao_Sistema As New DataSet
            tDados_Config_Padrao_Sistema = Get_Configuracoes_Padrao_Sistema()
            If tDados_Config_Padrao_Sistema.Tables.Count > 0 Then
                If tDados_Config_Padrao_Sistema.Tables(0).Rows.Count > 0 Then
                    X_Gravar_Serie_ao_Digitar = CBool(tDados_Config_Padrao_Sistema.Tables(0).Rows(0)!X_GRAVAR_SERIE_AO_DIGITAR.ToString)
                End If
            End If

            Dim tDados_Config_Usua As New DataSet
            tDados_Config_Usua = Get_Configuracoes_Usuario()
            If tDados_Config_Usua.Tables.Count > 0 Then
                If tDados_Config_Usua.Tables(0).Rows.Count > 0 Then
                    X_Conferencia_Produto = CBool(tDados_Config_Usua.Tables(0).Rows(0)!X_CONFERENCIA_PRODUTOS_OUTRAS_NF.ToString)
                    X_Baixar_Financeira_Devolucao = CBool(tDados_Config_Usua.Tables(0).Rows(0)!X_BAIXAR_FINANCEIRO_DEVOLUCAO.ToString)
                    X_Finaliza_Entrada_TRF_Usuario = CBool(tDados_Config_Usua.Tables(0).Rows(0)!X_FINALIZAR_ENTRADA_TRANSFERENCIA.ToString)
                End If
            End If

            Dim tDados_Config_Financeiras As New DataSet
            tDados_Config_Financeiras = Get_Configuracoes_Financeiras()
            If tDados_Config_Financeiras.Tables.Count > 0 Then
                If tDados_Config_Financeiras.Tables(0).Rows.Count > 0 Then
                    X_Transferencia_Financeira_Devolucao = CBool(tDados_Config_Financeiras.Tables(0).Rows(0)!X_TRANSFERENCIA_FINANCEIRA_AUTOMATICA_DEVOLUCAO_NF.ToString)
                    Nr_Metodo_Adiantamento_Devolucao = CLng(tDados_Config_Financeiras.Tables(0).Rows(0)!NR_METODO_ADIANTAMENTO_DEVOLUCAO_NF.ToString)
                End If
            End If

            Dim tDados_Config_PDV As New DataSet
            tDados_Config_PDV = Get_Configuracoes_PDV()
            If tDados_Config_PDV.Tables.Count > 0 Then
                If tDados_Config_PDV.Tables(0).Rows.Count > 0 Then
                    Cod_Cliente_Padrao = tDados_Config_PDV.Tables(0).Rows(0)!CD_CLIENTE_PADRAO.ToString
                End If
            End If

            ' X_Utiliza_Destino_Operacao controls both whether the destination combo can be used
            ' and whether its panel is shown.
            If X_Utiliza_Destino_Operacao = True Then
                cmb_Nr_Destino_Operacao.Enabled = True
                Pnl_Destino_Operacao.Visible = True
            Else
                cmb_Nr_Destino_Operacao.Enabled = False
                Pnl_Destino_Operacao.Visible = False
            End If

            ' With Nr_Regime_Apuracao_Custo equal to 0 or 2, btn_Custos is disabled. Load never
            ' enables it for any other value, so it keeps its designer state.
            If Nr_Regime_Apuracao_Custo = 0 Or Nr_Regime_Apuracao_Custo = 2 Then btn_Custos.Enabled = False

            ' Every load starts with X_Alterou_Valores False and txt_VlAdicionalUnitario disabled.
            X_Alterou_Valores = False
            txt_VlAdicionalUnitario.Enabled = False

            Carrega_Configuracoes_Empresa()
            Carrega_Configuracoes_Filial()

            ' The company and branch settings are loaded before the ICMS destination group lookup.
            Get_Grupo_Tributacao_ICMS_Destinatario()

            frm_Principal.st_Status.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            frm_Principal.lbl_Produto.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            System.Windows.Forms.Application.DoEvents()

            ' The UF shown in the main status bar picks the branch. The seven listed states always
            ' hide btn_Nota. Every other state shows it only when the reduction checks below pass.
            Select Case frm_Principal.st_UF.Text
                Case "DF", "GO", "MS", "MA", "RJ", "SC", "TO"
                    btn_Nota.Visible = False

                Case Else
                    Dim VeOntem As Date
                    VeOntem = Nothing

                    Dim tOntem As String
                    tOntem = String.Empty
                    ' Reads the latest DT_MOVIMENTO in TBL_PDV_REDUCAO_Z for this printer, branch
                    ' and company. An empty result hides btn_Nota.
                    tOntem = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "TOP 1 DT_MOVIMENTO", "TBL_PDV_REDUCAO_Z", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " ORDER BY DT_MOVIMENTO DESC", "", "", False)
                    If Trim(tOntem) <> "" Then
                        VeOntem = Convert.ToDateTime(tOntem)
                        ' If the last reduction is on day D, VeOntem becomes D+1. The TBL_PDV
                        ' count then matches rows whose DT_CUPOM_FISCAL, written as yyyy-MM-dd,
                        ' equals D+1.
                        VeOntem = VeOntem.AddDays(1)

                        Dim tUlt_Reducao As Date
                        tUlt_Reducao = Nothing

                        Dim tRed As String
                        tRed = String.Empty
                        ' Runs the same query as tOntem, so tUlt_Reducao holds the same date D.
                        tRed = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "TOP 1 DT_MOVIMENTO", "TBL_PDV_REDUCAO_Z", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " ORDER BY DT_MOVIMENTO DESC", "", "", False)
                        If Trim(tRed) <> "" Then
                            tUlt_Reducao = Convert.ToDateTime(tRed)

                            Dim nPdv As String
                            Dim tDtMov As String
                            Dim tHrMov As String

                            tDtMov = String.Empty
                            tHrMov = String.Empty
                            ' Busca_Count's result is kept in a String, so the later test compares
                            ' it with the text "0".
                            nPdv = Busca_Count("TBL_PDV", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CONVERT(VARCHAR(10), DT_CUPOM_FISCAL, 120) = '" & Format(VeOntem, "yyyy-MM-dd") & "'")

                            If IsDate(tUlt_Reducao) = False Then tUlt_Reducao = "01/01/1900"
                            tDtMov = Format(tUlt_Reducao, "dd/MM/yyyy")
                            ' tHrMov holds D+1 as dd/MM/yyyy text. tDtMov is filled but not read
                            ' again in this method.
                            tHrMov = Format(VeOntem, "dd/MM/yyyy")

                            ' btn_Nota is shown only when tUlt_Reducao (D) differs from that D+1
                            ' text and no TBL_PDV row exists for D+1. Otherwise it is hidden.
                            If tUlt_Reducao <> tHrMov And nPdv = "0" Then
                                btn_Nota.Visible = True
                            Else
                                btn_Nota.Visible = False
                            End If
                        Else
                            btn_Nota.Visible = False
                        End If
                    Else
                        btn_Nota.Visible = False
                    End If
            End Select

            ' Novo(0) runs only after every setting and flag above has been loaded, so the blank
            ' record is built with the current configuration.
            Novo(0)

            If IsNumeric(txt_SerieNF.Text) Then
                ' The Validating handler is called directly with a new CancelEventArgs, so the
                ' default series from the billing settings goes through the same check as a typed
                ' value. Nothing here reads a Cancel that the handler might set.
                Call txt_SerieNF_Validating(Me, New CancelEventArgs)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.GotFocus
        ' ComFocus receives the hint text and the value 1, and SemFocus gets the same value on
        ' LostFocus, so the two calls stay paired.
        ComFocus(txt_Entidade, "Código da Entidade.", 1)
    End Sub

    Private Sub txt_Entidade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.LostFocus
        SemFocus(txt_Entidade, 1)
    End Sub

    Private Sub txt_Entidade_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            ' The Cd_Campo_Pesq key calls btn_Entidade_Click directly, not through SendKeys, and
            ' passes on the KeyEventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Entidade_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Entidade.KeyPress
        ' Each typed character is replaced by the result of Letras before the text box uses it.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
End Class
