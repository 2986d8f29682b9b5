' Loads, and prepares for new entry, one equipment row of a service order on this form. Localizar
' filters the SEL_ORDEM_SERVICO_EQUIPAMENTOS view by the order number in ed_Pedido and the code in
' Codigo_Pesquisado, copies each column into its control, then reloads the header and item totals.
' Novo optionally offers to save the current row, then stops early when the parent order already
' has services, items or equipment. Carrega_Dados_Cabecalho copies the order code and client from
' frm_Ordem_Servico, so that form must be open and filled first. Every routine reports exceptions
' to Trata_Erros with its own name.
Imports ADODB

Partial Public Class frm_Ordem_Servico_Equipamentos
    Inherits System.Windows.Forms.Form

#Region "Rotina Padrão de Manipulação da Ordem de Servico"

    ''' <summary>
    ''' Codigo_Pesquisado must hold the item code before this is called, and ed_Pedido the order
    ''' number. The recordset TbOrdem_ServicoItens stays open afterwards and is shared with Novo,
    ''' which closes it for Comando 2.
    ''' </summary>
    Private Sub Localizar()
        Try

            ' Verificar Codigo Pesquisado
            If Codigo_Pesquisado = Nothing Then Exit Sub

            ' Rotina para converter todos os Campos para 
            Type_Cast(Me)

            ' DoEvents lets the status bar repaint before the query blocks the UI thread.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            ' Inicia Progress Bar
            Loading_Inicia()

            Dim vSQL As String
            With TbOrdem_ServicoItens

                ' A State of 1 is adStateOpen; an ADO recordset must be closed before Open is
                ' called on it again.
                If .State = 1 Then
                    .Close()
                End If

                '' Codigo para filtar um determinado Registro de acordo com a Pesquisa.
                vSQL = "SELECT * FROM DBO.SEL_ORDEM_SERVICO_EQUIPAMENTOS WHERE " &
                    "(CD_ORDEM = " & Val(ed_Pedido.Text) & ") AND (CD_ITEM = " & Val(Codigo_Pesquisado) & ")"

                ' Val turns both texts into numbers, so non-numeric text becomes 0. For example,
                ' ed_Pedido "125" and code "3" give WHERE (CD_ORDEM = 125) AND (CD_ITEM = 3).
                .Open(vSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                ' Clearing the code means a second call without a new search returns at the first
                ' check.
                Codigo_Pesquisado = Nothing
                vSQL = String.Empty

                ' Verifica se o Item foi achado
                If .RecordCount <= 0 Then
                    ' When no row matches, only the buttons and progress bar are reset; the header
                    ' and totals are not reloaded and the controls keep their current text.
                    Controla_Botoes(4)
                    Loading_Fim()
                    Exit Sub
                End If

                ' Carrega as Informações Contidas em Tela para Edicao.
                If IsNumeric(.Fields("CD_ID").Value) Then lbl_ID.Text = .Fields("CD_ID").Value
                ' Numeric columns are copied only when IsNumeric accepts them, so a NULL leaves
                ' whatever the control already held.
                If IsNumeric(.Fields("CD_ITEM").Value) Then ed_Item.Text = .Fields("CD_ITEM").Value

                If IsNumeric(.Fields("CD_EQUIPAMENTO").Value) Then txt_Equipamento.Text = .Fields("CD_EQUIPAMENTO").Value
                If IsNumeric(.Fields("CD_VEICULO").Value) Then txt_Veiculo.Text = .Fields("CD_VEICULO").Value
                If IsNumeric(.Fields("NR_ANO_FABRICACAO").Value) Then txt_Ano_Fabricacao.Text = .Fields("NR_ANO_FABRICACAO").Value
                If IsNumeric(.Fields("NR_ANO_MODELO").Value) Then txt_Ano_Modelo.Text = .Fields("NR_ANO_MODELO").Value
                If IsNumeric(.Fields("CD_MARCA").Value) Then txt_Marca.Text = .Fields("CD_MARCA").Value
                If IsNumeric(.Fields("CD_MODELO").Value) Then txt_Modelo.Text = .Fields("CD_MODELO").Value
                If IsNumeric(.Fields("NR_QUILOMETRAGEM").Value) Then txt_Quilometragem.Text = .Fields("NR_QUILOMETRAGEM").Value

                ' Text columns follow the same rule, skipping only DBNull.
                If Not IsDBNull(.Fields("NR_SERIE").Value) Then txt_NrSerie.Text = .Fields("NR_SERIE").Value
                If Not IsDBNull(.Fields("NR_PLACA").Value) Then txt_NrPlaca.Text = .Fields("NR_PLACA").Value
                If Not IsDBNull(.Fields("NR_RENAVAM").Value) Then txt_NrRenavam.Text = .Fields("NR_RENAVAM").Value
                If Not IsDBNull(.Fields("DS_OBS").Value) Then txt_OBS.Text = .Fields("DS_OBS").Value

                ' Dates use the default date-to-string conversion, so their layout follows the
                ' machine's regional settings.
                If IsDate(.Fields("DT_GARANTIA").Value) Then txt_DtGarantia.Text = .Fields("DT_GARANTIA").Value
                If IsDate(.Fields("DT_ENTREGA").Value) Then txt_DtEntrega.Text = .Fields("DT_ENTREGA").Value
                ' Only the time part is shown. For example, a stored value whose time is 14:05:09
                ' displays as "14:05:09".
                If IsDate(.Fields("HR_ENTREGA").Value) Then txt_HrEntrega.Text = Format(CDate(.Fields("HR_ENTREGA").Value), "HH:mm:ss")

                ' Unlike HR_ENTREGA above, the raw field value is formatted without a CDate
                ' conversion first.
                If IsDate(.Fields("HR_INICIO").Value) Then txt_Hora_Inicio.Text = Format(.Fields("HR_INICIO").Value, "HH:mm:ss")

                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                ' Dados Moduar
                txt_Calado_Chegada.Text = If(Not IsDBNull(.Fields("DS_CALADO_CHEGADA").Value), .Fields("DS_CALADO_CHEGADA").Value, "")
                ' These lines write "" on NULL, so unlike the checks above they clear values left
                ' over from a previous record.
                txt_Calado_Saida.Text = If(Not IsDBNull(.Fields("DS_CALADO_SAIDA").Value), .Fields("DS_CALADO_SAIDA").Value, "")
                txt_Hr_Chegada.Text = If(Not IsDBNull(.Fields("HR_CHEGADA").Value), .Fields("HR_CHEGADA").Value, "")

                txt_Dt_Atracacao.Text = If(Not IsDBNull(.Fields("DT_ATRACACAO").Value), .Fields("DT_ATRACACAO").Value, "")
                txt_Hr_Atracacao.Text = If(Not IsDBNull(.Fields("HR_ATRACACAO").Value), .Fields("HR_ATRACACAO").Value, "")

                txt_Dt_Desatracacao.Text = If(Not IsDBNull(.Fields("DT_DESATRACACAO").Value), .Fields("DT_DESATRACACAO").Value, "")
                txt_Hr_Desatracacao.Text = If(Not IsDBNull(.Fields("HR_DESATRACACAO").Value), .Fields("HR_DESATRACACAO").Value, "")

                txt_Nr_Qtd_Pesagem.Text = If(Not IsDBNull(.Fields("NR_QTD_PESAGEM").Value), .Fields("NR_QTD_PESAGEM").Value, "")
                txt_Peso.Text = If(Not IsDBNull(.Fields("VL_PESO").Value), .Fields("VL_PESO").Value, "")

                txt_Armazem_Origem.Text = If(Not IsDBNull(.Fields("DS_ARMAZEM_ORIGEM").Value), .Fields("DS_ARMAZEM_ORIGEM").Value, "")
                txt_Armazem_Destimo.Text = If(Not IsDBNull(.Fields("DS_ARMAZEM_DESTINO").Value), .Fields("DS_ARMAZEM_DESTINO").Value, "")
                txt_Armador.Text = If(Not IsDBNull(.Fields("DS_ARMADOR").Value), .Fields("DS_ARMADOR").Value, "")
                txt_Remocoes.Text = If(Not IsDBNull(.Fields("NR_REMOCOES").Value), .Fields("NR_REMOCOES").Value, "")
                txt_Transbordo_Na_Carga.Text = If(Not IsDBNull(.Fields("NR_TRANSBORDO_CARGA").Value), .Fields("NR_TRANSBORDO_CARGA").Value, "")


                ' Dados Eletronica
                txt_Eletronico_Marca.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_MARCA").Value), .Fields("DS_ELETRONICO_MARCA").Value, "")
                ' IIf evaluates both arguments before choosing, but the result matches the If
                ' lines above: NULL columns clear the control.
                txt_Eletronico_Modelo.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_MODELO").Value), .Fields("DS_ELETRONICO_MODELO").Value, "")
                txt_Eletronico_Potencia.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_POTENCIA").Value), .Fields("DS_ELETRONICO_POTENCIA").Value, "")
                txt_Eletronico_RPM.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_RPM").Value), .Fields("DS_ELETRONICO_RPM").Value, "")
                txt_Eletronico_Tensao.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_TENSAO").Value), .Fields("DS_ELETRONICO_TENSAO").Value, "")
                txt_Eletronico_Setor.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_SETOR").Value), .Fields("DS_ELETRONICO_SETOR").Value, "")
                txt_Eletronico_NroSerie.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_NRO_SERIE").Value), .Fields("DS_ELETRONICO_NRO_SERIE").Value, "")
                txt_Eletronico_Corrente.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_CORRENTE").Value), .Fields("DS_ELETRONICO_CORRENTE").Value, "")
                txt_Eletronico_Defeito.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_DEFEITO").Value), .Fields("DS_ELETRONICO_DEFEITO").Value, "")
                txt_Eletronico_Solucao.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_SOLUCAO").Value), .Fields("DS_ELETRONICO_SOLUCAO").Value, "")
                txt_Eletronico_TesteAVazio.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_TESTE_VAZIO").Value), .Fields("DS_ELETRONICO_TESTE_VAZIO").Value, "")
                txt_Eletronico_IsolacaoBOBMassa.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_ISOLACAO_BOB_MASSA").Value), .Fields("DS_ELETRONICO_ISOLACAO_BOB_MASSA").Value, "")
                txt_Eletronico_IsolacaoBOBBOB.Text = IIf(Not IsDBNull(.Fields("DS_ELETRONICO_ISOLACAO_BOB_BOB").Value), .Fields("DS_ELETRONICO_ISOLACAO_BOB_BOB").Value, "")


                ' Verifica os Relacionamentos
                st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                ' This status message goes to the form's own st_Status, not to frm_Principal's
                ' status bar.
                Application.DoEvents()

                ' These descriptions come from the same view row and fill the labels that show
                ' names for the codes loaded above.
                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                If Not IsDBNull(.Fields("DS_MODELO").Value) Then lbl_Modelo.Text = .Fields("DS_MODELO").Value
                If Not IsDBNull(.Fields("DS_MARCA").Value) Then lbl_Marca.Text = .Fields("DS_MARCA").Value
                If Not IsDBNull(.Fields("DS_EQUIPAMENTO").Value) Then lbl_Equipamento.Text = .Fields("DS_EQUIPAMENTO").Value
                If Not IsDBNull(.Fields("DS_VEICULO").Value) Then lbl_Veiculo.Text = .Fields("DS_VEICULO").Value

            End With

            ' Inicia Rotinas para Carregar bases Complementares
            Carrega_Dados_Cabecalho()
            ' Runs after the fields are loaded, so ed_Pedido is overwritten with
            ' frm_Ordem_Servico.lbl_Cod.Text even when the two differ.
            Carrega_Totais_Itens()

            ' The same button state as the not-found path, so the form ends in state 4 either way.
            Controla_Botoes(4)
            Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Loading_Fim is not called on this path, and the exception message is passed along
            ' with the method name taken through reflection.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Comando 0 comes from the New action and is checked against the buttons. Comando 2 closes the
    ''' shared recordset. Any other value skips both blocks and goes straight to resetting the
    ''' fields.
    ''' </summary>
    Private Sub Novo(Comando As Byte)
        Try

            '''''''''''''''''''''''''''''
            ' Rotinas de Verificações de Restrições de Acesso a inclusão de Registros
            '''''''''''''''''''''''''''''

            ' Restricao para Codigo de Chamado já Existente
            If frm_Ordem_Servico.ed_Status.Text = "2" Then Exit Sub

            ' Reached only when the parent order status is not "2"; with status "2" nothing on
            ' this form changes.
            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            If Comando = 0 Then

                ' A disabled New button makes the request a no-op.
                If btn_Novo.Enabled = False Then Exit Sub

                ' With Edit disabled, the user is asked to save, and Gravar(0) runs only on Yes.
                ' The reset below happens whichever answer is given.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(0)
                    End If
                End If

            End If

            If Comando = 2 Then
                ' Closing the recordset detaches the form from the previously loaded row before
                ' the fields are reset.
                If TbOrdem_ServicoItens.State = 1 Then
                    TbOrdem_ServicoItens.Close()
                End If
            End If

            '  Rotina que verifica os Campos da Tela que deverao receber de valor padrao
            Type_Cast(Me)

            '   Formata os Campos de Edição
            Formata_Campos()

            '   Verifica a existencia de Itens anteriormente Lançados para nao permitir a Inclusao de 
            '   Novo Servicos para Evitar a possibilidade de duplicidades
            If Busca_Count("TBL_ORDEM_SERVICO_SERVICOS", "CD_ORDEM = " & Val(frm_Ordem_Servico.lbl_Cod.Text)) > 0 Then
                ' Garante que o Item possa ser Inserido porem da entrada em salvar
                Procedures.Habilita_Campo(2, Me)
                ' The counts are checked in order: services, then items, then equipment for the
                ' parent order. The first positive count enables the fields with mode 2, disables
                ' New and Delete, and skips Controla_Botoes(1). A blank lbl_Cod becomes CD_ORDEM =
                ' 0 through Val.
                btn_Novo.Enabled = False
                btn_Excluir.Enabled = False
                Exit Sub
            ElseIf Busca_Count("TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM = " & Val(frm_Ordem_Servico.lbl_Cod.Text)) > 0 Then
                ' Garante que o Item possa ser Inserido porem da entrada em salvar
                Procedures.Habilita_Campo(2, Me)
                ' This is the same lock-down as the services case, reached only when there are no
                ' services but items exist.
                btn_Novo.Enabled = False
                btn_Excluir.Enabled = False
                Exit Sub
            ElseIf Busca_Count("TBL_ORDEM_SERVICO_EQUIPAMENTOS", "CD_ORDEM = " & Val(frm_Ordem_Servico.lbl_Cod.Text)) > 0 Then
                ' Garante que o Item possa ser Inserido porem da entrada em salvar
                Procedures.Habilita_Campo(2, Me)
                ' This is the same lock-down again, reached only when there are neither services
                ' nor items but equipment rows exist.
                btn_Novo.Enabled = False
                btn_Excluir.Enabled = False
                Exit Sub
            End If

            ' Reached only when all three counts are zero.
            Controla_Botoes(1)
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' This fills ed_Pedido, which Localizar later reads to build its query, so it must run before
    ''' any search that depends on the order number.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try

            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            ' The form's "Fornecedor" fields receive the parent order's client code and the client
            ' name as typed there.
            ed_Pedido.Text = frm_Ordem_Servico.lbl_Cod.Text
            ed_Fornecedor.Text = frm_Ordem_Servico.txt_Cliente.Text
            lbl_Fornecedor.Text = frm_Ordem_Servico.txt_Cliente_Digitado.Text

            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Errors here are reported under this routine's name, separate from Localizar's own
            ' handler.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
#End Region

End Class
