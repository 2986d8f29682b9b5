' Handles the report, edit, cancel, delete and save actions for one equipment item of a service
' order on this form. Gravar does most of the work: it collects validation errors on the shared
' frm_Principal.ErrorProvider, writes every column through the TbOrdem_ServicoItens recordset, and
' then reloads the item by setting Codigo_Pesquisado from ed_Item and calling Localizar. Cancelar
' reloads through the same pair, and Relatorio may call Gravar before printing. A numeric lbl_ID
' is the marker all these methods test to tell a saved item from one still being entered, and
' Gravar is what sets it after an insert.
Option Explicit On
Imports ADODB

Partial Public Class frm_Ordem_Servico_Equipamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The report needs a saved item, so an unsaved one is saved first. For a saved item in edit
    ''' mode, where btn_Editar is disabled and the user has X_ALTERAR permission, the user is asked
    ''' whether to save, and the report runs whichever answer is given.
    ''' </summary>
    Private Sub Relatorio()
        Try
            If Not IsNumeric(lbl_ID.Text) Then
                Call Gravar(0)
                ' lbl_ID stays non-numeric when Gravar stopped on validation or on an exception,
                ' so no report is built for an item that was never stored.
                If Not IsNumeric(lbl_ID.Text) Then Exit Sub
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then Gravar(0)
                End If
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."

            ' DoEvents lets the status text repaint before the report setup blocks the UI thread.
            Call Application.DoEvents()
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The filter uses the order code in ed_Pedido and not the item, so the report covers
            ' every equipment row of the order. For order 15 the formula reads
            ' "{SEL_ORDEM_SERVICO_EQUIPAMENTOS.CD_ORDEM} = 15".
            Ds_Formula_Relatorio = "{SEL_ORDEM_SERVICO_EQUIPAMENTOS.CD_ORDEM} = " & ed_Pedido.Text
            Call Centra_Relatorio("rel_OrdemServico_Equipamentos.lay", "DADOS DA ORDEM DE SERVIÇO EQUIPAMENTOS.", "Relatório de Ordem de Serviço Equipamentos", False, 0)

        Catch ex As Exception
            ' Every method here sends errors to Trata_Erros with its own name, taken by
            ' reflection, and the form name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Editing is refused when the parent frm_Ordem_Servico shows status "2", which its message
    ''' calls a completed or finished order. Otherwise the method acts only while btn_Editar is
    ''' enabled, so the button state also serves as the guard for this action.
    ''' </summary>
    Private Sub Alterar()
        Try
            If frm_Ordem_Servico.ed_Status.Text = "2" Then
                Call MsgBox("Não é Possível Alterar uma Ordem de Serviço Concluída/Finalizada.", vbInformation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            If btn_Editar.Enabled = False Then Exit Sub

            Call Controla_Botoes(3)
            If txt_Equipamento.Enabled = True Then txt_Equipamento.Focus()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' A saved item is restored by reloading it from the database, keyed on ed_Item, which discards
    ''' unsaved edits. An unsaved item instead has Type_Cast applied to the form, and the buttons
    ''' are reset with Controla_Botoes(1).
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(lbl_ID.Text) Then
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
                Exit Sub
            End If

            Call Type_Cast(Me)
            Call Controla_Botoes(1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Deleting needs btn_Excluir enabled and a confirmation. For an unsaved item only "Cancelar
    ''' Cadastro?" is asked and no row is touched. Both paths then recalculate totals and call
    ''' Novo(2) to leave the form ready for another item.
    ''' </summary>
    Private Sub Excluir()
        Try
            If btn_Excluir.Enabled = False Then Exit Sub
            st_Status.Text = "Aguarde... Excluíndo Dados."
            Call Application.DoEvents()

            If IsNumeric(lbl_ID.Text) Then
                ' vbDefaultButton2 makes No the default answer, so pressing Enter does not delete.
                If MsgBox("Confirma Exclusão do Item de Entrada : " & lbl_Equipamento.Text & "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub

                Call Loading_Inicia()

                ' Val turns both codes into numbers for the WHERE clause. Order 15 and item 3 give
                ' "(CD_ORDEM = 15) AND (CD_ITEM = 3)", which removes only that item of that order.
                Call Deleta_Dados("TBL_ORDEM_SERVICO_EQUIPAMENTOS", "(CD_ORDEM = " & Val(ed_Pedido.Text) & ") AND (CD_ITEM = " & Val(ed_Item.Text) & ")")

                ' Linha_Atual is decremented before Atualiza_Item runs, so Atualiza_Item already
                ' sees the lower row index.
                Linha_Atual -= 1
                Call Atualiza_Item()

            Else
                If MsgBox("Cancelar Cadastro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub
            End If

            Call Carrega_Totais_Itens()
            Call Novo(2)

            If txt_Equipamento.Enabled = True Then txt_Equipamento.Focus()

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the current item. Validation runs first and returns before any recordset work. Then
    ''' the row is inserted or updated, and the saved item is reloaded and the totals refreshed.
    ''' </summary>
    Private Sub Gravar(Comando As Byte)
        Try
            If btn_Salvar.Enabled = False Then Exit Sub
            ' Sending TAB moves focus off the control being typed in, so its leave handling
            ' happens before Formata_Campos and the checks read the text boxes.
            Call SendKeys.Send("{TAB}")

            Call Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Call Application.DoEvents()

            ' Each check only flags its control on the shared ErrorProvider and nothing returns
            ' yet, so all missing fields are marked in one pass before Verifica_ErrorProvider
            ' decides.
            If Not IsNumeric(txt_Equipamento.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Equipamento, "Código do Equipamento é Obrigatório.")
            If Not IsDate(txt_DtEntrega.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEntrega, "Data de Entrega é Obrigatório.")
            Call Verifica_Permite_Item_Duplicado(lbl_ID.Text, txt_Equipamento, "CD_EQUIPAMENTO", dgv_Detalhamento)

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                Call MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                ' Focus goes to a flagged control so the user lands on something to correct, and
                ' the Exit Sub keeps the recordset untouched.
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Call Application.DoEvents()

            Call Loading_Inicia()

            Dim Exec As String = ""
            With TbOrdem_ServicoItens
                ' State 0 is closed. The recordset is then opened on CD_ORDEM = 0 with a dynamic,
                ' pessimistically locked cursor and is used to write rows through, not to read the
                ' order's items.
                If .State = 0 Then
                    Exec = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS WHERE (CD_ORDEM = 0)"
                    Call .Open(Exec, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    Exec = String.Empty
                End If

                ' Only a new item gets AddNew, the creating user in CD_USUARIO, and an item number
                ' from Busca_MaxItem limited to the current order. That number is placed in
                ' ed_Item so that the CD_ITEM assignment below and the later reload both use it.
                If Not IsNumeric(lbl_ID.Text) Then
                    Call .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario

                    ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_ORDEM_SERVICO_EQUIPAMENTOS", "CD_ORDEM = " & Val(ed_Pedido.Text))
                End If

                .Fields("CD_ORDEM").Value = ed_Pedido.Text
                .Fields("CD_ITEM").Value = ed_Item.Text
                ' CD_USUARIOAT, and DT_ATUALIZACAO further down, are rewritten on every save,
                ' unlike CD_USUARIO, which is set only on insert.
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_EQUIPAMENTO").Value = txt_Equipamento.Text
                .Fields("DS_EQUIPAMENTO").Value = lbl_Equipamento.Text
                ' Quilometragem here and peso further down go through CDbl without a check. Text
                ' CDbl cannot convert raises an exception, and the Catch then cancels the pending
                ' row.
                .Fields("NR_QUILOMETRAGEM").Value = CDbl(txt_Quilometragem.Text)

                ' Optional fields follow one rule: text that passes IsNumeric, IsDate or a
                ' non-blank test is stored as typed, and anything else stores DBNull. A blank
                ' txt_Veiculo therefore clears CD_VEICULO instead of writing an empty string or
                ' zero.
                If IsNumeric(txt_Veiculo.Text) Then
                    .Fields("CD_VEICULO").Value = txt_Veiculo.Text
                Else
                    .Fields("CD_VEICULO").Value = DBNull.Value
                End If
                If IsNumeric(txt_Marca.Text) Then
                    .Fields("CD_MARCA").Value = txt_Marca.Text
                Else
                    .Fields("CD_MARCA").Value = DBNull.Value
                End If
                If IsNumeric(txt_Modelo.Text) Then
                    .Fields("CD_MODELO").Value = txt_Modelo.Text
                Else
                    .Fields("CD_MODELO").Value = DBNull.Value
                End If
                If Trim(txt_NrSerie.Text) <> "" Then
                    .Fields("NR_SERIE").Value = txt_NrSerie.Text
                Else
                    .Fields("NR_SERIE").Value = DBNull.Value
                End If
                If IsNumeric(txt_Ano_Fabricacao.Text) Then
                    .Fields("NR_ANO_FABRICACAO").Value = txt_Ano_Fabricacao.Text
                Else
                    .Fields("NR_ANO_FABRICACAO").Value = DBNull.Value
                End If
                If IsNumeric(txt_Ano_Modelo.Text) Then
                    .Fields("NR_ANO_MODELO").Value = txt_Ano_Modelo.Text
                Else
                    .Fields("NR_ANO_MODELO").Value = DBNull.Value
                End If
                If Trim(txt_NrPlaca.Text) <> "" Then
                    .Fields("NR_PLACA").Value = txt_NrPlaca.Text
                Else
                    .Fields("NR_PLACA").Value = DBNull.Value
                End If
                If Trim(txt_NrRenavam.Text) <> "" Then
                    .Fields("NR_RENAVAM").Value = txt_NrRenavam.Text
                Else
                    .Fields("NR_RENAVAM").Value = DBNull.Value
                End If
                If IsDate(txt_DtGarantia.Text) Then
                    .Fields("DT_GARANTIA").Value = txt_DtGarantia.Text
                Else
                    .Fields("DT_GARANTIA").Value = DBNull.Value
                End If
                If IsDate(txt_HrEntrega.Text) Then
                    .Fields("HR_ENTREGA").Value = txt_HrEntrega.Text
                Else
                    .Fields("HR_ENTREGA").Value = DBNull.Value
                End If
                If IsDate(txt_DtEntrega.Text) Then
                    .Fields("DT_ENTREGA").Value = txt_DtEntrega.Text
                Else
                    .Fields("DT_ENTREGA").Value = DBNull.Value
                End If
                If IsDate(txt_Hora_Inicio.Text) Then
                    .Fields("HR_INICIO").Value = txt_Hora_Inicio.Text
                Else
                    .Fields("HR_INICIO").Value = DBNull.Value
                End If
                If Trim(txt_OBS.Text) <> "" Then
                    .Fields("DS_OBS").Value = txt_OBS.Text
                Else
                    .Fields("DS_OBS").Value = DBNull.Value
                End If
                ' The same null-when-empty rule, written with the If operator, which evaluates
                ' only the branch it chooses.
                .Fields("DS_CALADO_CHEGADA").Value = If(Trim(txt_Calado_Chegada.Text) = "", DBNull.Value, txt_Calado_Chegada.Text)
                .Fields("DS_CALADO_SAIDA").Value = If(Trim(txt_Calado_Saida.Text) = "", DBNull.Value, txt_Calado_Saida.Text)
                .Fields("HR_CHEGADA").Value = If(Not IsDate(txt_Hr_Chegada.Text), DBNull.Value, txt_Hr_Chegada.Text)
                .Fields("DT_ATRACACAO").Value = If(Not IsDate(txt_Dt_Atracacao.Text), DBNull.Value, txt_Dt_Atracacao.Text)
                .Fields("HR_ATRACACAO").Value = If(Not IsDate(txt_Hr_Atracacao.Text), DBNull.Value, txt_Hr_Atracacao.Text)
                .Fields("DT_DESATRACACAO").Value = If(Not IsDate(txt_Dt_Desatracacao.Text), DBNull.Value, txt_Dt_Desatracacao.Text)
                .Fields("HR_DESATRACACAO").Value = If(Not IsDate(txt_Hr_Desatracacao.Text), DBNull.Value, txt_Hr_Desatracacao.Text)
                .Fields("NR_QTD_PESAGEM").Value = If(Not IsNumeric(txt_Nr_Qtd_Pesagem.Text), DBNull.Value, txt_Nr_Qtd_Pesagem.Text)
                .Fields("VL_PESO").Value = CDbl(txt_Peso.Text)
                .Fields("DS_ARMAZEM_ORIGEM").Value = If(Trim(txt_Armazem_Origem.Text) = "", DBNull.Value, txt_Armazem_Origem.Text)
                .Fields("DS_ARMAZEM_DESTINO").Value = If(Trim(txt_Armazem_Destimo.Text) = "", DBNull.Value, txt_Armazem_Destimo.Text)
                .Fields("DS_ARMADOR").Value = If(Trim(txt_Armador.Text) = "", DBNull.Value, txt_Armador.Text)
                .Fields("NR_REMOCOES").Value = If(Not IsNumeric(txt_Remocoes.Text), DBNull.Value, txt_Remocoes.Text)
                .Fields("NR_TRANSBORDO_CARGA").Value = If(Not IsNumeric(txt_Transbordo_Na_Carga.Text), DBNull.Value, txt_Transbordo_Na_Carga.Text)

                ' Ficha Técnica de Serviços em Motores Elétricos
                .Fields("DS_ELETRONICO_MARCA").Value = IIf(Trim(txt_Eletronico_Marca.Text) <> "", txt_Eletronico_Marca.Text, DBNull.Value)
                ' IIf always evaluates both arguments, which is harmless here because both are
                ' plain values. The result is the text when it is not blank after Trim, and
                ' otherwise DBNull.
                .Fields("DS_ELETRONICO_MODELO").Value = IIf(Trim(txt_Eletronico_Modelo.Text) <> "", txt_Eletronico_Modelo.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_POTENCIA").Value = IIf(Trim(txt_Eletronico_Potencia.Text) <> "", txt_Eletronico_Potencia.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_RPM").Value = IIf(Trim(txt_Eletronico_RPM.Text) <> "", txt_Eletronico_RPM.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_TENSAO").Value = IIf(Trim(txt_Eletronico_Tensao.Text) <> "", txt_Eletronico_Tensao.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_SETOR").Value = IIf(Trim(txt_Eletronico_Setor.Text) <> "", txt_Eletronico_Setor.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_NRO_SERIE").Value = IIf(Trim(txt_Eletronico_NroSerie.Text) <> "", txt_Eletronico_NroSerie.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_CORRENTE").Value = IIf(Trim(txt_Eletronico_Corrente.Text) <> "", txt_Eletronico_Corrente.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_DEFEITO").Value = IIf(Trim(txt_Eletronico_Defeito.Text) <> "", txt_Eletronico_Defeito.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_SOLUCAO").Value = IIf(Trim(txt_Eletronico_Solucao.Text) <> "", txt_Eletronico_Solucao.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_TESTE_VAZIO").Value = IIf(Trim(txt_Eletronico_TesteAVazio.Text) <> "", txt_Eletronico_TesteAVazio.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_ISOLACAO_BOB_MASSA").Value = IIf(Trim(txt_Eletronico_IsolacaoBOBMassa.Text) <> "", txt_Eletronico_IsolacaoBOBMassa.Text, DBNull.Value)
                .Fields("DS_ELETRONICO_ISOLACAO_BOB_BOB").Value = IIf(Trim(txt_Eletronico_IsolacaoBOBBOB.Text) <> "", txt_Eletronico_IsolacaoBOBBOB.Text, DBNull.Value)

                ' The update timestamp comes from Busca_DataHora_Servidor instead of the local
                ' clock.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                ' Nothing reaches the table until Update. Any exception before this point leaves
                ' the row in edit mode for the Catch to cancel.
                Call .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' Busca_Identity is read right after Update, and giving lbl_ID a number turns the item
            ' into a saved one for Relatorio, Cancelar and Excluir. Both branches then reload the
            ' item by ed_Item so the screen shows the stored values.
            If Not IsNumeric(lbl_ID.Text) Then
                lbl_ID.Text = Busca_Identity("TBL_ORDEM_SERVICO_EQUIPAMENTOS")
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            Else
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            End If

            st_Status.Text = "Aguarde... Gerando Contabilização do Lançamento."
            Call Application.DoEvents()

            Call Carrega_Totais_Itens()
            ' With X_Novo_Registro_Item set, the key that Busca_Descricao_Tecla gives for Cd_Novo
            ' is sent, wrapped in braces as SendKeys expects.
            If X_Novo_Registro_Item Then SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
            st_Status.Text = "Pronto."
        Catch ex As Exception
            ' State 1 is open. Cancelling an AddNew or edit still in progress keeps a half-filled
            ' row from remaining on the recordset that the next Gravar call writes through.
            If TbOrdem_ServicoItens.State = 1 AndAlso TbOrdem_ServicoItens.EditMode <> EditModeEnum.adEditNone Then TbOrdem_ServicoItens.CancelUpdate()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
End Class
