' Drives the billing-note form's toolbar state and launches its printouts. Controla_Botoes takes a
' command code and sets field enablement, button states and, for a new record, default values,
' checking each action against the permission flags in TbPermissoes. The report routines share one
' sequence: make sure the record has a numeric launch code in lbl_Cod (saving through Gravar if
' needed), set frm_Chamou to name the print context, show frm_Configuracoes_Impressao, store a
' selection formula in Ds_Formula_Relatorio and then call Centra_Relatorio with a layout file.
' frm_Chamou and Ds_Formula_Relatorio are form-wide state that Centra_Relatorio reads, so both
' must be set before it is called.
Imports System.Security.Cryptography
Imports nMivorio.SATCFe
Imports System.Math

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form


#Region "Botões da Barra de Menu"
    ''' <summary>
    ''' Comando 1 prepares a new record, 3 opens the current one for editing and 4 returns to browse
    ''' mode and records changes. Comando 2 has no Case, so it only updates the status text.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            '*******************************************************************
            '* Descrição dos Comandos:
            '* 1 - Novo
            '* 2 - Salvar
            '* 3 - Editar
            '* 4 - Cancelar
            '*******************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status bar repaint before the lookups below run on the UI thread.
            Application.DoEvents()

            '**********************************************
            '* Verifica Nível de Acesso a Itens de Menu
            '* Verifica se o Usuário pode Fazer Inclusão
            '**********************************************
            If (TbPermissoes.Fields("X_INCLUIR").Value = False) And (TbPermissoes.Fields("X_EXCLUIR").Value = False) And (TbPermissoes.Fields("X_ALTERAR").Value = False) Then
                ' Habilita_Campo is called with 2 on every locked path and with 1 on every
                ' editable path in this method.
                Habilita_Campo(2, Me)

                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    Case 1 '* Novo
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            ' Inclusion right present: fields are opened and saving is allowed.
                            ' Without it, the defaults below are still filled in, but the fields
                            ' stay locked.
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        Configura_Campos(Me)

                        ' Shrinking both arrays to one element marks the record as new. On the
                        ' next Cancelar, Vetor_Dados_Anterior.Length is 1, so no change log is
                        ' written and the screen snapshot only becomes the new baseline.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        ' Per-record flags are cleared here so values from the previously shown
                        ' note do not carry into the new one.
                        Cod_Serie_Enviar_Dados_NFSE = 0
                        X_Faturar_Automaticamente = False

                        If Desc_Especie <> "" Then
                            txt_Especie.Text = Desc_Especie
                        End If

                        If Desc_Marca <> "" Then
                            txt_Marca.Text = Desc_Marca
                        End If

                        ' These form-level strings hold GNRE/ST and discount values that are not
                        ' bound to visible fields, so clearing the textboxes alone would not reset
                        ' them.
                        Vl_Base_GNRE_ST = ""
                        VL_GNRE_ST = ""

                        Vl_Desconto_Itens = ""
                        Vl_Desconto_Servicos = ""

                        lbl_Orcamento.Text = ""

                        ' Assigning the number 0 to Text converts it to "0", so totals start as
                        ' numeric text rather than empty strings.
                        ed_VlBase_ICMS.Text = 0
                        ed_VlBase_ICMS_Subst.Text = 0
                        ed_VlFunrural.Text = 0
                        ed_VlICMS.Text = 0
                        ed_VlICMS_Subst.Text = 0
                        ed_VlIPI.Text = 0
                        ed_VlProdutos.Text = 0
                        ed_VlServicos.Text = 0
                        ed_VlTotalNF.Text = 0
                        ed_NrItens.Text = 0
                        ed_NrPeso_Destino.Text = 0
                        ed_VlTotal_Descontos.Text = 0

                        ed_Documento.Text = ""
                        ed_NFE.Text = ""
                        ed_NrProtocoloNFE.Text = ""
                        ed_Status_NFE.Text = ""

                        ' Retroactive entry is switched off for a new note, which also keeps
                        ' ed_Documento and ed_NFE locked when Editar runs later.
                        txt_DtEmissao.Text = Busca_DataHora_Servidor(1)
                        X_Digitacao_Retroativa = False

                        ' Exit date and time are filled only when the form-level flag asks for it.
                        ' Argument 1 is the same one used for the emission date, and 3 is used for
                        ' the time.
                        If X_Data_Hora_Saida_NF = True Then
                            txt_DtSaida.Text = Busca_DataHora_Servidor(1)                           'Busca Data Hora do Servidor
                            txt_Hora_Saida.Text = Busca_DataHora_Servidor(3)
                        End If

                        If X_Utiliza_Destino_Operacao = True Then
                            cmb_Nr_Destino_Operacao.Enabled = True
                            Pnl_Destino_Operacao.Visible = True
                        Else
                            cmb_Nr_Destino_Operacao.Enabled = False
                            Pnl_Destino_Operacao.Visible = False
                        End If

                        ' One CancelEventArgs is shared by every Validating handler called below.
                        ' Calling the handlers directly runs their lookups as if the user had
                        ' tabbed out of each field. Cancel is not read afterwards.
                        Dim cancelar As New System.ComponentModel.CancelEventArgs


                        frm_Principal.st_Status.Text = "Buscando dados da Filial."
                        Application.DoEvents()

                        ' The branch must be filled and validated before the series, because the
                        ' series lookup below reads ed_Filial.Text.
                        ed_Filial.Text = Codigo_Filial
                        ed_Filial_Validating(Me, cancelar)

                        ' txt_DescCampo is cleared after each handler call so one lookup's
                        ' description does not leak into the next.
                        txt_DescCampo = ""

                        frm_Principal.st_Status.Text = "Buscando Série NF da Filial."
                        Application.DoEvents()

                        ' A numeric default series is used as is. Otherwise the active series for
                        ' this branch and company is fetched and written back into
                        ' Nr_Serie_Padrao_NF, so later Novo calls can take the numeric path.
                        If IsNumeric(Nr_Serie_Padrao_NF) = True Then
                            frm_Principal.st_Status.Text = "Buscando dados da Série."
                            Application.DoEvents()

                            txt_SerieNF.Text = Nr_Serie_Padrao_NF
                            txt_SerieNF_Validating(Me, cancelar)


                            txt_DescCampo = ""
                        ElseIf IsNumeric(Nr_Serie_Padrao_NF) = False Then
                            frm_Principal.st_Status.Text = "Buscando dados da Série."
                            Application.DoEvents()

                            Dim Cd_Filial_Serie As Long
                            ' A non-numeric branch code skips the query and leaves the series
                            ' empty, which is then validated like any other value.
                            If Long.TryParse(ed_Filial.Text, Cd_Filial_Serie) Then
                                Nr_Serie_Padrao_NF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SERIE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_FILIAL = " & Cd_Filial_Serie & " AND CD_EMPRESA = " & Codigo_Empresa & " AND X_ATIVO = 1", "", "", False)
                            Else
                                Nr_Serie_Padrao_NF = ""
                            End If

                            txt_SerieNF.Text = Nr_Serie_Padrao_NF
                            txt_SerieNF_Validating(Me, cancelar)

                            txt_DescCampo = ""
                        End If

                        frm_Principal.st_Status.Text = "Definindo Tipo de Frete."
                        ' Freight type 1 and status "1" are the defaults for a new note. Relatorio
                        ' later treats status 2 differently from every other value.
                        txt_Frete.Text = 1
                        txt_Frete_Validating(Me, cancelar)

                        txt_DescCampo = ""

                        frm_Principal.st_Status.Text = "Validando Status."
                        Application.DoEvents()

                        ed_Status.Text = "1"
                        ed_Status_Validating(Me, cancelar)

                        txt_Tipo_NFe.Text = 1
                        lbl_Tipo_NFe.Text = Get_Tipo_NFe(txt_Tipo_NFe.Text)

                        ' Selects the combo entry whose index matches the stored Nr_Ind_Pres
                        ' default.
                        cmb_Nr_Ind_Pres.SelectedIndex = Get_Index_Colecao_Nr_Ind_Pres(Nr_Ind_Pres)

                        frm_Principal.ErrorProvider.Clear()

                        ' Formata_Campos runs last, after all defaults have been written.
                        Formata_Campos()

                    Case 3 '* Editar
                        ' Without the alter right, Editar changes nothing at all: buttons and
                        ' fields keep their current state.
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False

                            Configura_Campos(Me)

                            ' A note that shows a budget reference keeps its discount panel
                            ' disabled unless X_Permitir_Alterar_Desconto_Orcamento allows
                            ' changes.
                            If lbl_Orcamento.Text <> "" Then
                                If X_Permitir_Alterar_Desconto_Orcamento = False Then
                                    pnl_Desconto.Enabled = False
                                End If
                            End If

                            If X_Utiliza_Destino_Operacao = True Then
                                cmb_Nr_Destino_Operacao.Enabled = True
                                Pnl_Destino_Operacao.Visible = True
                            Else
                                cmb_Nr_Destino_Operacao.Enabled = False
                                Pnl_Destino_Operacao.Visible = False
                            End If

                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If

                            ' The document and NF-e numbers can be edited only when the note was
                            ' marked as retroactive entry.
                            If X_Digitacao_Retroativa = True Then
                                ed_Documento.Enabled = True
                                ed_NFE.Enabled = True
                            Else
                                ed_Documento.Enabled = False
                                ed_NFE.Enabled = False
                            End If

                            btn_Cancelar.Enabled = True
                        End If
                    Case 4 '* Cancelar
                        ' Return to browse mode. Novo and Editar come back only if the matching
                        ' permission allows them, while Excluir and Cancelar are always disabled.
                        Habilita_Campo(2, Me)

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

                        If X_Utiliza_Destino_Operacao = True Then
                            Pnl_Destino_Operacao.Visible = True
                        Else
                            Pnl_Destino_Operacao.Visible = False
                        End If

                        '*********************************************************
                        '* GRAVA ALTERAÇÕES 
                        '*********************************************************
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        If Vetor_Dados_Anterior.Length > 1 Then
                            Grava_Vetor_Dados_Tela(Me, "TBL_NOTAS_FATURAMENTO", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select

            End If
            frm_Principal.st_Status.Text = "Pronto."


        Catch ex As Exception
            ' Every failure goes to Trata_Erros with the running method's name attached, so the
            ' user sees an error message instead of the exception escaping the event.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Rotinas de Relatórios"
    ''' <summary>
    ''' Prints the fiscal mirror of the note, with no fiscal value, filtered by its launch code.
    ''' </summary>
    Private Sub Relatorio_Conferencia()
        Try
            ' A non-numeric code means the record was never saved. Gravar(0) is tried first, and
            ' if the code is still not numeric the save failed, so nothing is printed.
            If IsNumeric(lbl_Cod.Text) = False Then
                Gravar(0)

                If IsNumeric(lbl_Cod.Text) = False Then
                    Exit Sub
                End If
            Else
                ' btn_Editar is disabled while Controla_Botoes has the form in Novo or Editar
                ' mode, so this asks to save only when unsaved edits may exist and the user may
                ' alter records.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            Gravar(0)
                        End If
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            ' The suffix tells the print settings form and the report launcher which report
            ' context is active.
            frm_Chamou = Me.Name & "_Conferencia"

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' Example: lbl_Cod "123" gives "{SEL_NOTAS_FATURAMENTO.CD_LANCAMENTO} = 123".
            Ds_Formula_Relatorio = "{SEL_NOTAS_FATURAMENTO.CD_LANCAMENTO} = " & lbl_Cod.Text

            Centra_Relatorio("rel_Notas_Faturamento_Conferencia.lay", "NOTA DE VENDA.", "Espelho da Nota Fiscal de Venda - SEM VALOR FISCAL", False, 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same save-then-print sequence as the mirror report, but with the invoice layout and the
    ''' "_Fatura" context.
    ''' </summary>
    Private Sub Relatorio_Fatura()
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Gravar(0)

                If IsNumeric(lbl_Cod.Text) = False Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            Gravar(0)
                        End If
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            frm_Chamou = Me.Name & "_Fatura"

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            Ds_Formula_Relatorio = "{SEL_NOTAS_FATURAMENTO.CD_LANCAMENTO} = " & lbl_Cod.Text

            Centra_Relatorio("rel_Notas_Faturamento_Fatura.lay", "FATURA.", "IMPRESSÃO DE FATURA - SEM VALOR FISCAL", False, 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 0 prints the note itself with a layout looked up from the database, 1 prints the
    ''' packing list (romaneio) and 2 prints the series list.
    ''' </summary>
    Private Sub Relatorio(ByVal Comando As Long)
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Gravar(0)

                If IsNumeric(lbl_Cod.Text) = False Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            Gravar(0)
                        End If
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            ' Status 2 uses the plain form name as context. Any other status, such as the "1" set
            ' by Novo, uses "_Pre_Nota". Cases 1 and 2 then overwrite this value.
            If ed_Status.Text = 2 Then
                frm_Chamou = Me.Name
            Else
                frm_Chamou = Me.Name & "_Pre_Nota"
            End If

            Select Case Comando
                Case 0 '* Série
                    Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

                    ' This case filters on the SRE_NOTAS_FATURAMENTO source, while the other
                    ' reports filter on SEL_NOTAS_FATURAMENTO.
                    Ds_Formula_Relatorio = "{SRE_NOTAS_FATURAMENTO.CD_LANCAMENTO} = " & lbl_Cod.Text

                    frm_Principal.st_Status.Text = "Aguarde... Buscando Relatório Venda Série."
                    Application.DoEvents()

                    Dim Ds_Relatorio As String = ""
                    Dim Cd_Serie As Long
                    ' The layout name set on the series takes priority. An empty or non-numeric
                    ' series leaves Ds_Relatorio empty, so the branch's layout name is tried next.
                    If Long.TryParse(txt_SerieNF.Text, Cd_Serie) Then
                        Ds_Relatorio = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_NOME_NOTA_VENDAS", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_SERIE = " & Cd_Serie, "", "", False)
                    End If

                    If Trim(Ds_Relatorio) = "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Buscando Relatório Venda Filial."
                        Application.DoEvents()

                        Dim Cd_Filial As Long
                        If Long.TryParse(ed_Filial.Text, Cd_Filial) Then
                            Ds_Relatorio = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_NOME_NOTA_VENDAS", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Cd_Filial, "", "", False)
                        End If
                    End If

                    ' With no layout on either the series or the branch, the method stops after a
                    ' message. The print settings form and the formula have already been set by
                    ' then.
                    If Trim(Ds_Relatorio) = "" Then
                        MsgBox("Relatório de Nota Fiscal não Configurado!" & vbNewLine & "Verifique o Nome do Relatório Configurado no [Cadastro de Filiais e/ou Cadastro de Séries].", vbExclamation, My.Application.Info.Title)

                        Exit Sub
                    End If

                    Centra_Relatorio(Ds_Relatorio, "DADOS DA NOTA FISCAL DE VENDA.", "Relatório de Nota Fiscal de Venda", False, 0)
                Case 1 '* Romaneio
                    ' frm_Chamou replaces the status-based name before the print settings dialog
                    ' is opened.
                    frm_Chamou = Me.Name & "_Romaneio"

                    Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

                    Ds_Formula_Relatorio = "{SEL_NOTAS_FATURAMENTO.CD_LANCAMENTO} = " & lbl_Cod.Text

                    Centra_Relatorio("rel_Notas_Faturamento_Romaneio.lay", "ROMANEIO - NOTAS DE FATURAMENTO.", "Relatório Romaneio de Notas de Faturamento", False, 0)
                Case 2 '* Série
                    frm_Chamou = Me.Name & "_Serie"

                    Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

                    Ds_Formula_Relatorio = "{SEL_NOTAS_FATURAMENTO.CD_LANCAMENTO} = " & lbl_Cod.Text

                    Centra_Relatorio("rel_Notas_Faturamento_Numero_Serie.lay", "RELAÇÃO DE SÉRIES CADASTRADAS.", "Relatório de Séries Cadastradas", False, 0)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Relatorio_RPS()

    End Sub


    Private Sub Relatorio_Laudo()
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Gravar(0)

                If IsNumeric(lbl_Cod.Text) = False Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            Gravar(0)
                        End If
                    End If
                End If
            End If

            ' The analysis report covers every lot used by this note's items, so the filter is
            ' built from the item rows.
            frm_Principal.st_Status.Text = "Aguarde... Configurando Filtro dos Lotes."
            Application.DoEvents()

            Dim TB_Lotes As New ADODB.Recordset
            Dim Ssql As String

            With TB_Lotes
                ' A client-side cursor makes RecordCount return the real row count, which the
                ' check below depends on.
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Items without a lot (CD_LOTE 0 or below) are left out.
            Ssql = "SELECT CD_LOTE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & lbl_Cod.Text & " AND CD_LOTE > 0 "

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TB_Lotes, Ssql)

            Ssql = String.Empty

            ' The first row starts the formula and each later row adds an OR term. Example: lots 5
            ' and 9 give "{SEL_LOTES.CD_LOTE} = 5 OR {SEL_LOTES.CD_LOTE} = 9". A lot used by two
            ' items appears twice.
            If TB_Lotes.RecordCount > 0 Then
                Ds_Formula_Relatorio = "{SEL_LOTES.CD_LOTE} = " & TB_Lotes.Fields("CD_LOTE").Value

                TB_Lotes.MoveNext()
                While TB_Lotes.EOF = False
                    Ds_Formula_Relatorio = Ds_Formula_Relatorio & " OR {SEL_LOTES.CD_LOTE} = " & TB_Lotes.Fields("CD_LOTE").Value

                    TB_Lotes.MoveNext()
                End While
            Else
                ' No lots means no report. The recordset is closed on this path as well before
                ' leaving.
                MsgBox("Nenhum Laudo a ser Impresso.", vbExclamation, My.Application.Info.Title)

                TB_Lotes.Close()
                TB_Lotes = Nothing

                Exit Sub
            End If

            TB_Lotes.Close()
            TB_Lotes = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            frm_Chamou = Me.Name & "_Laudo"

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            Ds_Formula_Relatorio = Ds_Formula_Relatorio

            Centra_Relatorio("rel_Laudo_Analise.lay", "LOTES/LAUDO.", "Lotes/Laudo", False, 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

End Class
