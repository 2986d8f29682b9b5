' Turns the service order shown on the form into a new quotation, copying its header, product
' lines and service lines inside one database transaction. First it checks the form's fields
' through the shared ErrorProvider, refuses an order that already has a quotation or whose status
' is grouped, and asks the user to confirm. It then inserts the header, reads back its identity
' and uses that code as the key for every child row. The attendance type's export mode decides
' whether products, services or grouped services are copied. Stock is then recalculated, and only
' if that succeeds is the transaction committed and the new quotation opened.
Imports ADODB

Partial Public Class frm_Ordem_Servico
    Inherits Form

    ''' <summary>
    ''' Needs a numeric lbl_Cod and relies on txt_Vendedor, txt_Cliente, txt_FrPagto, ed_Status and
    ''' txt_Tipo_Atendimento holding the current order's data. Nothing is written before
    ''' Transacao_Iniciar; after it, every failure path either calls Transacao_Cancelar or reaches
    ''' the Catch, which also cancels.
    ''' </summary>
    Private Sub Gera_Orcamento_Dav()
        Try

            ' Stays 0 when no attendance type is typed, and 0 appears in both the product and the
            ' service Case lists, so both kinds of lines are copied by default.
            Dim Cod_Tipo_Atendimento As Long = 0

            ' With no loaded order there is nothing to convert, so the method returns quietly
            ' without a message.
            If Not IsNumeric(lbl_Cod.Text) Then
                Exit Sub
            End If

            ' These checks only set error text on the provider and do not stop. The single
            ' Verifica_ErrorProvider test below decides whether to go on, so every problem is
            ' flagged in one pass.
            If Not IsNumeric(txt_Vendedor.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Para Gerar Orçamento o Código do Vendedor é Obrigatório.")
            End If

            If Not IsNumeric(txt_Cliente.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Para Gerar Orçamento o Código do Cliente é Obrigatório.")
            End If

            ' Runs only when both client and payment form are numeric. A True result clears the
            ' client's error with an empty string, so a block message left from an earlier attempt
            ' does not keep failing validation.
            If IsNumeric(txt_Cliente.Text) And IsNumeric(txt_FrPagto.Text) Then
                If Get_Cliente_Bloqueado(Me, txt_FrPagto.Text, txt_Cliente.Text) = False Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Ordem de Serviço Bloqueado para esse Cliente nas Vendas a Prazo.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
                End If
            End If

            ' A True result means at least one control on this form still has error text.
            ' Seta_Foco_Erro then moves the focus to a flagged control before returning.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", 48, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            Dim Rst As New ADODB.Recordset
            Dim strCampos As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status bar repaint before the blocking query. The same pattern
            ' follows every status message below.
            System.Windows.Forms.Application.DoEvents()

            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' This duplicate check filters on txt_Codigo.Text, whereas every copy statement
                ' below filters on lbl_Cod.Text.
                strCampos = "SELECT CD_ORCAMENTO FROM DBO.TBL_ORCAMENTOS WHERE CD_ORDEM_SERVICO = " & txt_Codigo.Text
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, strCampos)
                strCampos = String.Empty
                ' The client-side cursor gives a real RecordCount. Any quotation already pointing
                ' at this order stops the process and shows its code, which keeps the rule of one
                ' quotation per order.
                If .RecordCount > 0 Then
                    MsgBox("Atenção Orçamento-Dav já gerado com esse pedido!" & vbNewLine _
                           & "Código do Lançamento do Orçamento: " & .Fields("CD_ORCAMENTO").Value, 48, My.Application.Info.Title)
                    Exit Sub
                End If
                .Close()
            End With
            Rst = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Buscando Status de Agrupamento."
            System.Windows.Forms.Application.DoEvents()
            ' Reads X_AGRUPAMENTO from the order's current status. An empty result (status not
            ' found) lets the process continue. A non-empty value is converted with CBool, and
            ' True blocks the generation.
            Dim blnPesquisa = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_AGRUPAMENTO", "TBL_STATUS", "CD_STATUS = " & ed_Status.Text, "", "", False)
            If Not Trim(blnPesquisa) = "" Then
                If CBool(blnPesquisa) = True Then
                    MsgBox("Ordem de Serviço Agrupada em outro Lançamento. Impossível Gerar Orçamento/DAV!", 48, My.Application.Info.Title)
                    Call Loading_Fim()
                    Exit Sub
                End If
            End If

            ' vbDefaultButton2 makes No the default, so pressing Enter cancels.
            If MsgBox("Confirma Geração para Orçamento-Dav do pedido atual?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            ' The transaction is opened only after every check and confirmation. If
            ' Transacao_Iniciar fails, nothing has been written yet.
            Call Loading_Inicia()
            If Transacao_Iniciar(Me) = False Then Exit Sub

            Dim Status_Padrao As String = ""

            Dim DSTabela_Configuracoes_Orcamentos As New DataSet
            ' Reads the default status from the first row of the quotation configuration.
            DSTabela_Configuracoes_Orcamentos = Get_Configuracoes_Orcamentos()
            If DSTabela_Configuracoes_Orcamentos.Tables.Count > 0 Then
                If DSTabela_Configuracoes_Orcamentos.Tables(0).Rows.Count > 0 Then
                    Status_Padrao = DSTabela_Configuracoes_Orcamentos.Tables(0).Rows(0)("CD_STATUS_PADRAO").ToString
                End If
            End If

            ' Falls back to "1" when the configuration is missing or holds a non-number. For
            ' example, an empty dataset leaves "", and that becomes "1".
            If Not IsNumeric(Status_Padrao) Then
                Status_Padrao = "1"
            End If

            If IsNumeric(txt_Tipo_Atendimento.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo Exportação Orçamento."
                System.Windows.Forms.Application.DoEvents()

                ' NR_FORMA_EXPORTACAO_ORCAMENTO becomes the selector for the two Select Case
                ' blocks below. Without a numeric attendance type it stays 0.
                Cod_Tipo_Atendimento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_FORMA_EXPORTACAO_ORCAMENTO", "TBL_TIPO_ATENDIMENTO", "CD_TIPO_ATENDIMENTO = " & txt_Tipo_Atendimento.Text, "", "", False)
            End If

            frm_Principal.st_Status.Text = "Aguarde Cabeçalho Gerando Dav."
            System.Windows.Forms.Application.DoEvents()

            ' A single INSERT…SELECT copies the header from SEL_ORDEM_SERVICO. The two column
            ' lists match by position, so any column added must go at the same place in both. Some
            ' values are fixed rather than copied: CD_FRETE 1, DS_IMPOSTOS 'Inclusos' and
            ' DS_VALIDADE '10 Dias'. DS_CABECALHO receives the order's DS_OBS_INTERNA. DT_EMISSAO
            ' and DT_ENTREGA both receive the login server date formatted yyMMdd.
            ConexaoBd.CnBanco.Execute("INSERT INTO dbo.TBL_ORCAMENTOS(CD_EMPRESA, CD_FILIAL, " &
                    "    CD_STATUS, " &
                    "            CD_ENTIDADE, CD_FORMA_PAGAMENTO, CD_CARTEIRA, CD_FRETE, CD_STATUS_SITUACAO, CD_VENDEDOR, " &
                    "                                     CD_USUARIO, CD_USUARIOAT, DS_IMPOSTOS, DS_CABECALHO,   DS_OBS,  " &
                    "                    DS_VALIDADE, DT_CADASTRO, DT_ATUALIZACAO,      DT_EMISSAO,           " &
                    "                                                        DT_ENTREGA,   " &
                    "   VL_DESCONTO, VL_TOTAL, NR_ITENS, " &
                    "         DS_ENTIDADE_DIGITADA, CD_ORDEM_SERVICO, CD_TABELA_PRECO, CD_MOEDA, VL_COTACAO) " &
                    "SELECT CD_EMPRESA, CD_FILIAL, " & Status_Padrao & ",  CD_CLIENTE,  CD_FORMA_PAGAMENTO, " &
                    "       CD_CARTEIRA, 1,        CD_STATUS_SITUACAO, CD_VENDEDOR, CD_USUARIO, CD_USUARIOAT, " &
                    "       'Inclusos',  DS_OBS_INTERNA, DS_OBS, '10 Dias',    GETDATE(),   GETDATE(),      " &
                    "'" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "', '" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "', " & _
                    "       VL_DESCONTO, VL_TOTAL, NR_ITENS, DS_CLIENTE,           CD_ORDEM,         CD_TABELA_PRECO, " & _
                    "       CD_MOEDA, VL_COTACAO " &
                    "            FROM dbo.SEL_ORDEM_SERVICO " &
                    "            WHERE CD_ORDEM = " & lbl_Cod.Text)
            ' Read straight after the header insert and before any other insert into
            ' TBL_ORCAMENTOS, so it refers to the row just created. Every item and service below
            ' is keyed by this value.
            Dim novo_codigo = Busca_Identity("DBO.TBL_ORCAMENTOS")

            ' GravarMD5 is called with a filter and table name after each block of writes: here
            ' for the header, and later for items, services, order items and the order.
            GravarMD5($"CD_ORCAMENTO = {novo_codigo}", "TBL_ORCAMENTOS", "")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Código Orçamento"
            System.Windows.Forms.Application.DoEvents()

            ' These tax variables live outside both Select blocks, so the product and service
            ' branches share them. Busca_Natureza refills the code and description for each row.
            Dim txtCodigo_Tributacao As String = String.Empty
            Dim txtDescricao_Tributacao As String = String.Empty
            ' The rates start as "0" strings so that CDbl in the item insert still works when no
            ' tax grid row is found.
            Dim txtAliquotaReducao As String = "0"
            Dim txtAliquotaMargem As String = "0"
            Dim txtAliquotaICMS As String = "0"
            Dim txtAliquotaSubstituicao As String = "0"

            'Busca o estado do cliente para aplicar a Redução ICMS
            Dim estado_cliente_servico = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_UF", "DBO.SEL_CLIENTES", "CD_ENTIDADE = " & txt_Cliente.Text, "", "", False)

            'OS - Produto - Servico - Agrupada
            Select Case Cod_Tipo_Atendimento
                ' Types 0, 1, 3 and 4 copy product lines. AndAlso makes the extra confirmation
                ' appear only for type 3; answering No skips products but keeps the header and
                ' services.
                Case 0, 1, 3, 4
                    Dim Processa_Produtos = True
                    If Cod_Tipo_Atendimento = 3 AndAlso MsgBox("Confirma Geração dos Produtos?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                        Processa_Produtos = False
                    End If

                    If Processa_Produtos Then
                        frm_Principal.st_Status.Text = "Aguarde... Iniciando Pesquisa Itens"
                        System.Windows.Forms.Application.DoEvents()
                        Dim Rst_Itens As New ADODB.Recordset
                        With Rst_Itens
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                            ' Opened directly with .Open rather than through Abrir_RecordSet,
                            ' using a read-only cursor that only drives the loop.
                            strCampos = "SELECT * FROM DBO.SEL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & lbl_Cod.Text
                            .Open(strCampos, Type.Missing, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            strCampos = String.Empty

                            Do Until .EOF

                                ' Rates are reset for every item, so an item with no tax grid row
                                ' gets zeros instead of the previous item's values. Al_PIS and
                                ' Al_COFINS are not locals, yet they are reset here as well.
                                txtAliquotaReducao = "0"
                                txtAliquotaMargem = "0"
                                txtAliquotaICMS = "0"
                                txtAliquotaSubstituicao = "0"
                                Al_PIS = "0"
                                Al_COFINS = "0"

                                ' Busca_Natureza gives the material's default nature. The tax grid
                                ' below replaces it only when it returns a numeric CD_CME_SAIDA.
                                Busca_Natureza(.Fields("CD_MATERIAL").Value, txtCodigo_Tributacao, txtDescricao_Tributacao)

                                ' The grid is looked up per material for this client and the
                                ' client's state, fetched once before the loop.
                                Dim Rst_Parametro_Tributario = Get_Grade_Tributaria(Me, "", txt_Cliente.Text, .Fields("CD_MATERIAL").Value, estado_cliente_servico, False, 0, 0)

                                If Rst_Parametro_Tributario.Tables.Count > 0 Then
                                    If Rst_Parametro_Tributario.Tables(0).Rows.Count > 0 Then
                                        If IsNumeric(Rst_Parametro_Tributario.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString) Then
                                            txtCodigo_Tributacao = Rst_Parametro_Tributario.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString
                                            txtDescricao_Tributacao = Rst_Parametro_Tributario.Tables(0).Rows(0).Item("DS_CME_SAIDA").ToString
                                        End If
                                        txtAliquotaReducao = Rst_Parametro_Tributario.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString
                                        txtAliquotaMargem = Rst_Parametro_Tributario.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                                        txtAliquotaICMS = Rst_Parametro_Tributario.Tables(0).Rows(0).Item("AL_ICMS").ToString
                                        txtAliquotaSubstituicao = Rst_Parametro_Tributario.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString
                                        ' PIS and COFINS are taken only when greater than zero;
                                        ' otherwise they keep "0". An empty grid value would make
                                        ' CDbl throw, which ends in the Catch and rolls everything
                                        ' back.
                                        If CDbl(Rst_Parametro_Tributario.Tables(0).Rows(0).Item("AL_PIS").ToString) > 0 Then
                                            Al_PIS = Rst_Parametro_Tributario.Tables(0).Rows(0).Item("AL_PIS").ToString
                                        End If
                                        If CDbl(Rst_Parametro_Tributario.Tables(0).Rows(0).Item("AL_COFINS").ToString) > 0 Then
                                            Al_COFINS = Rst_Parametro_Tributario.Tables(0).Rows(0).Item("AL_COFINS").ToString
                                        End If
                                    End If
                                End If

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Produtos."
                                System.Windows.Forms.Application.DoEvents()

                                ' One INSERT…SELECT per item, filtered by order and CD_ITEM, so
                                ' each quotation item keeps the order's item number. With
                                ' X_Tecnico_Vendedor on, the salesman is the line's technician
                                ' when set and the typed salesman otherwise. Each rate goes
                                ' through CDbl and then has its comma replaced by a dot, so a
                                ' local value such as 12,5 becomes the SQL literal 12.5.
                                ConexaoBd.CnBanco.Execute("INSERT INTO dbo.TBL_ORCAMENTOS_ITENS(CD_ORCAMENTO,           " &
                                    "CD_ITEM,  CD_MATERIAL,     CD_VENDEDOR,                                 " &
                                    "                                         CD_CME,                  " &
                                    "                     DS_CME,                           " &
                                    "CD_USUARIO, CD_USUARIOAT, DS_MATERIAL, DS_UNIDADE, DT_CADASTRO, DT_ATUALIZACAO, " &
                                    "NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO, PR_DESCONTO, " &
                                    "    AL_ICMS,    " &
                                    "                                 AL_PIS,   " &
                                    "                                  AL_COFINS,   " &
                                    "                              AL_ICMS_SUBST,  " &
                                    "                                 AL_MARGEM_SUBST,   " &
                                    "                                  PR_REDUCAO,   " &
                                    "                                DS_OBS, X_PROMOCAO, " &
                                    "CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " &
                                    "VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" &
                                    "SELECT 			  " & novo_codigo & ", CD_ITEM,  CD_MATERIAL, " & IIf(X_Tecnico_Vendedor, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & ", " & IIf(txtCodigo_Tributacao = String.Empty, "NULL", txtCodigo_Tributacao) & ", '" & IIf(txtDescricao_Tributacao = String.Empty, "NULL", Replace(txtDescricao_Tributacao, "'", "''")) & "',  " &
                                                               "CD_USUARIO, CD_USUARIOAT, DS_MATERIAL, DS_UNIDADE, DT_CADASTRO, DT_ATUALIZACAO, " &
                                                               "NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO, PR_DESCONTO, " &
                                                               "" & Replace(CDbl(txtAliquotaICMS), ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " ,  " &
                                                               "" & Replace(CDbl(txtAliquotaSubstituicao), ",", ".") & ", " &
                                                               "" & Replace(CDbl(txtAliquotaMargem), ",", ".") & ", " &
                                                               "" & Replace(CDbl(txtAliquotaReducao), ",", ".") & ", " &
                                                               "DS_OBS, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " &
                                                               "VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA " &
                                                               "FROM dbo.SEL_ORDEM_SERVICO_ITENS WHERE " &
                                                               "CD_ORDEM = " & lbl_Cod.Text & " AND CD_ITEM = " & .Fields("CD_ITEM").Value)

                                ' Called once per copied item with the new quotation code and the
                                ' item number.
                                Atualiza_Registro_D4(novo_codigo, Rst_Itens.Fields("CD_ITEM").Value, "ORCAMENTO_ITEM", False, 0)

                                .MoveNext()
                            Loop

                            ' Runs after the loop, so the hash covers all items of the new
                            ' quotation at once.
                            GravarMD5($"CD_ORCAMENTO = {novo_codigo}", "TBL_ORCAMENTOS_ITENS", "")

                            .Close()
                        End With
                        Rst_Itens = Nothing

                    End If
            End Select

            'Serviços OS
            Select Case Cod_Tipo_Atendimento
                ' Types 0, 2, 3 and 4 copy services. Only type 4 asks for confirmation, mirroring
                ' the products prompt for type 3.
                Case 0, 2, 3, 4
                    Dim Processa_Servicos = True
                    If Cod_Tipo_Atendimento = 4 AndAlso MsgBox("Confirma Geração dos Serviços?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                        Processa_Servicos = False
                    End If

                    If Processa_Servicos Then
                        frm_Principal.st_Status.Text = "Aguarde... Iniciando Pesquisa Serviços."
                        System.Windows.Forms.Application.DoEvents()

                        Dim Rst_Servicos As New ADODB.Recordset
                        With Rst_Servicos
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                            strCampos = "SELECT * FROM DBO.SEL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & lbl_Cod.Text

                            .Open(strCampos, Type.Missing, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            strCampos = String.Empty
                            ' The RecordCount guard keeps GravarMD5 from running when the order
                            ' has no services.
                            If .RecordCount > 0 Then
                                ' Acts as a scratch output control. Get_Aliquota_ISS writes the
                                ' ISS rate into its Text, and CDbl reads it back for the insert.
                                ' It is reused for every row.
                                Dim Txt As New System.Windows.Forms.TextBox
                                Do Until .EOF

                                    Get_Aliquota_ISS(Txt, .Fields("CD_SERVICO").Value, txt_Cliente.Text)

                                    Busca_Natureza(.Fields("CD_SERVICO").Value, txtCodigo_Tributacao, txtDescricao_Tributacao)

                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                    System.Windows.Forms.Application.DoEvents()

                                    ' One INSERT…SELECT per service, matched by order and CD_ITEM.
                                    ' CD_CME is placed unquoted into the SQL, so it must be
                                    ' numeric. DS_UNIDADE is fixed to 'UN', and AL_ISS gets the
                                    ' rate from Txt with its comma turned into a dot.
                                    ConexaoBd.CnBanco.Execute("INSERT INTO dbo.TBL_ORCAMENTOS_SERVICOS(CD_ORCAMENTO,            " &
                                                           "CD_ITEM,      CD_CME,          DS_CME,          CD_VENDEDOR, " &
                                                           "                                             " &
                                                           "                                CD_SERVICO, CD_USUARIO, CD_USUARIOAT, DS_SERVICO,  DS_UNIDADE, DT_CADASTRO, DT_ATUALIZACAO, " &
                                                           "    AL_ISS, " &
                                                           "                               NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA, " &
                                                           "VL_DESCONTO, PR_DESCONTO)" &
                                                           "SELECT 			      " & novo_codigo & ",  CD_ITEM,  " & txtCodigo_Tributacao & ",'" & Replace(txtDescricao_Tributacao, "'", "''") & "', " & IIf(X_Tecnico_Vendedor, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & ", " &
                                                           "CD_SERVICO, CD_USUARIO, CD_USUARIOAT, DS_SERVICO, 'UN',        DT_CADASTRO, DT_ATUALIZACAO, " &
                                                           "" & Replace(CDbl(Txt.Text), ",", ".") & ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA, " &
                                                           "VL_DESCONTO, PR_DESCONTO " &
                                                           "FROM dbo.SEL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & lbl_Cod.Text & " AND " &
                                                           "CD_ITEM = " & .Fields("CD_ITEM").Value)
                                    .MoveNext()
                                Loop
                                GravarMD5($"CD_ORCAMENTO = {novo_codigo}", "TBL_ORCAMENTOS_SERVICOS", "")
                            End If
                            .Close()
                        End With
                        Rst_Servicos = Nothing
                    End If

                ' Type 5 reads services from the grouped view and builds each row through an ADO
                ' AddNew. Item numbers restart at 1 through Documento_Contador instead of keeping
                ' the source CD_ITEM.
                Case 5
                    Dim Documento_Contador As Long = 1
                    Dim txtValor_Servico As String = 0
                    Dim Valor_Custo_Material_Servico As String = 0

                    frm_Principal.st_Status.Text = "Aguarde... Iniciando Pesquisa Serviços."
                    System.Windows.Forms.Application.DoEvents()

                    Dim Rst_Gravar_Orcamento_Servico As New ADODB.Recordset
                    With Rst_Gravar_Orcamento_Servico
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With

                    Dim Rst_Dados_Gravar_Orcamento_Servico As New ADODB.Recordset
                    With Rst_Dados_Gravar_Orcamento_Servico
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With

                    ' When the attendance type has X_ATUALIZA_CUSTO_MATERIA_PRIMA set, each order
                    ' item's raw material cost is recomputed first. The per-service cost summed
                    ' further down reads these freshly stored values, so this step must come
                    ' before the service loop.
                    Dim bln_Atualiza_Custo_MP As Boolean = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_ATUALIZA_CUSTO_MATERIA_PRIMA", "TBL_TIPO_ATENDIMENTO", "CD_TIPO_ATENDIMENTO = " & txt_Tipo_Atendimento.Text, "", "", False)

                    With Rst_Dados_Gravar_Orcamento_Servico
                        strCampos = "SELECT * FROM DBO.SEL_ORDEM_SERVICO_ITENS_SERVICO_AGRUPADA WHERE CD_ORDEM = " & lbl_Cod.Text
                        .Open(strCampos, Type.Missing, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        strCampos = String.Empty

                        If Rst_Dados_Gravar_Orcamento_Servico.RecordCount > 0 Then

                            If bln_Atualiza_Custo_MP Then

                                Dim Rst_gravar_custo_servico_MP As New ADODB.Recordset
                                With Rst_gravar_custo_servico_MP
                                    .ActiveConnection = ConexaoBd.CnBanco
                                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                                    strCampos = "SELECT CD_ORDEM, CD_ITEM, CD_MATERIAL FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & lbl_Cod.Text
                                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_gravar_custo_servico_MP, strCampos)
                                    strCampos = String.Empty

                                    If .RecordCount > 0 Then

                                        Do Until Rst_gravar_custo_servico_MP.EOF

                                            ' Sums unit price times converted quantity over the
                                            ' raw materials linked to this item. For example,
                                            ' materials at 3.50 × 2 and 1.00 × 4 give 11.
                                            Valor_Custo_Material_Servico = Sum_Campo_Tabela("(VL_UNITARIO * NR_QUANTIDADE_CONVERTIDA)", "TBL_ORDEM_SERVICO_MATERIA_PRIMA", "CD_ORDEM = " & lbl_Cod.Text & " AND CD_ITEM_VINCULADO = " & Rst_gravar_custo_servico_MP.Fields("CD_ITEM").Value)

                                            ' The sum's comma is replaced by a dot so the value
                                            ' works as an SQL numeric literal, for example "11,5"
                                            ' becomes 11.5.
                                            ConexaoBd.CnBanco.Execute("UPDATE TBL_ORDEM_SERVICO_ITENS SET VL_CUSTO_MATERIA_PRIMA = " & Replace(Valor_Custo_Material_Servico, ",", ".") & " WHERE CD_ORDEM = " & lbl_Cod.Text & " AND CD_ITEM = " & Rst_gravar_custo_servico_MP.Fields("CD_ITEM").Value)

                                            Atualiza_Registro_D4(lbl_Cod.Text, Rst_gravar_custo_servico_MP.Fields("CD_ITEM").Value, "ORDEM_SERVICO_ITEM", True, 1)

                                            .MoveNext()
                                        Loop

                                        ' Runs once after every order item has its new cost.
                                        GravarMD5($"CD_ORDEM = {lbl_Cod.Text}", "TBL_ORDEM_SERVICO_ITENS", "")
                                    End If
                                    .Close()
                                End With
                                Rst_gravar_custo_servico_MP = Nothing

                            End If

                            ' Same scratch output control as in the services branch, receiving the
                            ' ISS rate for each grouped service.
                            Dim Txt As New System.Windows.Forms.TextBox

                            Do Until Rst_Dados_Gravar_Orcamento_Servico.EOF

                                Get_Aliquota_ISS(Txt, Rst_Dados_Gravar_Orcamento_Servico.Fields("CD_SERVICO").Value, txt_Cliente.Text)

                                Busca_Natureza(Rst_Dados_Gravar_Orcamento_Servico.Fields("CD_SERVICO").Value, txtCodigo_Tributacao, txtDescricao_Tributacao)

                                ' Reset per service, so a flagged service with no linked materials
                                ' stores a cost of 0 instead of the previous service's cost.
                                Valor_Custo_Material_Servico = 0

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                System.Windows.Forms.Application.DoEvents()
                                With Rst_Gravar_Orcamento_Servico
                                    If .State = 1 Then .Close()
                                    ' Filtering on CD_ORCAMENTO = 0 is used to get an empty
                                    ' recordset with the table's columns to AddNew into. It is
                                    ' closed and reopened for each row.
                                    strCampos = "SELECT * FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = 0 "
                                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Gravar_Orcamento_Servico, strCampos)
                                    strCampos = String.Empty

                                    ' .State is non-zero only when the recordset opened, and only
                                    ' then is a new row started.
                                    If .State Then .AddNew()
                                    .Fields("CD_ORCAMENTO").Value = novo_codigo
                                    ' Sequential numbering 1, 2, 3… in the order the grouped view
                                    ' returns its rows.
                                    .Fields("CD_ITEM").Value = Documento_Contador
                                    .Fields("CD_CME").Value = txtCodigo_Tributacao
                                    .Fields("DS_CME").Value = txtDescricao_Tributacao
                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                    .Fields("CD_SERVICO").Value = Rst_Dados_Gravar_Orcamento_Servico.Fields("CD_SERVICO").Value
                                    .Fields("DS_SERVICO").Value = Rst_Dados_Gravar_Orcamento_Servico.Fields("DS_SERVICO").Value
                                    ' Grouped services use the unit "SV", while the plain service
                                    ' branch writes 'UN'.
                                    .Fields("DS_UNIDADE").Value = "SV"
                                    .Fields("DT_CADASTRO").Value = Busca_DataHora_Servidor(1)
                                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(1)
                                    .Fields("AL_ISS").Value = CDbl(Txt.Text)
                                    .Fields("NR_QUANTIDADE").Value = Rst_Dados_Gravar_Orcamento_Servico.Fields("NR_QUANTIDADE").Value
                                    .Fields("VL_UNITARIO").Value = Rst_Dados_Gravar_Orcamento_Servico.Fields("VL_UNITARIO").Value
                                    ' The total is computed on the client instead of copied: 3 ×
                                    ' 25.00 gives 75.00. The discount is stored separately and not
                                    ' subtracted here.
                                    .Fields("VL_TOTAL").Value = Rst_Dados_Gravar_Orcamento_Servico.Fields("NR_QUANTIDADE").Value * Rst_Dados_Gravar_Orcamento_Servico.Fields("VL_UNITARIO").Value
                                    .Fields("VL_DESCONTO").Value = Rst_Dados_Gravar_Orcamento_Servico.Fields("VL_DESCONTO").Value

                                    ' The technician becomes the salesman only when the grouped
                                    ' row has a numeric CD_TECNICO and X_Tecnico_Vendedor is on.
                                    ' Every other case uses the typed salesman.
                                    If IsNumeric(Rst_Dados_Gravar_Orcamento_Servico.Fields("CD_TECNICO").Value) Then
                                        If X_Tecnico_Vendedor Then
                                            .Fields("CD_VENDEDOR").Value = Rst_Dados_Gravar_Orcamento_Servico.Fields("CD_TECNICO").Value
                                        Else
                                            .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                                        End If
                                    Else
                                        .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                                    End If

                                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Serviço Atualiza Custo"
                                    System.Windows.Forms.Application.DoEvents()
                                    ' The flag is read from TBL_MATERIAIS using the service code,
                                    ' so the cost is attached only to services marked for it.
                                    If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_ATUALIZA_CUSTO_MATERIA_PRIMA_OS", "TBL_MATERIAIS", "CD_MATERIAL = " & Rst_Dados_Gravar_Orcamento_Servico.Fields("CD_SERVICO").Value, "", "", False)) Then
                                        'pesquisa todos os materiais ligados ao servicos
                                        Dim Rst_Mpr As New ADODB.Recordset
                                        With Rst_Mpr
                                            .ActiveConnection = ConexaoBd.CnBanco
                                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                                            If .State = 1 Then .Close()
                                            ' Finds the distinct material and linked-item pairs
                                            ' for this service at this exact unit price, matching
                                            ' how the grouped row was formed. The price goes
                                            ' through CDbl and a comma-to-dot swap to compare as a
                                            ' literal.
                                            strCampos = "SELECT CD_MATERIAL, CD_ITEM_VINCULADO FROM DBO.TBL_ORDEM_SERVICO_ITENS_SERVICO WHERE CD_ORDEM = " & lbl_Cod.Text & " AND CD_SERVICO = " & Rst_Dados_Gravar_Orcamento_Servico.Fields("CD_SERVICO").Value & " AND VL_UNITARIO = " & Replace(CDbl(Rst_Dados_Gravar_Orcamento_Servico.Fields("VL_UNITARIO").Value), ",", ".") & " GROUP BY CD_MATERIAL, CD_ITEM_VINCULADO"
                                            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Mpr, strCampos)
                                            strCampos = String.Empty
                                            If .RecordCount > 0 Then
                                                Dim CDS_MPR As String = ""
                                                Do Until Rst_Mpr.EOF
                                                    ' Builds one condition per pair. With pairs (10,1)
                                                    ' and (12,3) it reads "(CD_MATERIAL = 10 AND CD_ITEM
                                                    ' = 1 OR CD_MATERIAL = 12 AND CD_ITEM = 3)". AND
                                                    ' binds tighter than OR, so each pair matches
                                                    ' together. The closing parenthesis keeps the OR
                                                    ' from escaping the "CD_ORDEM = … AND" prefix.
                                                    If Trim(CDS_MPR) = "" Then
                                                        CDS_MPR = "(CD_MATERIAL = " & Rst_Mpr.Fields("CD_MATERIAL").Value & " AND CD_ITEM = " & Rst_Mpr.Fields("CD_ITEM_VINCULADO").Value
                                                    Else
                                                        CDS_MPR = CDS_MPR & " OR CD_MATERIAL = " & Rst_Mpr.Fields("CD_MATERIAL").Value & " AND CD_ITEM = " & Rst_Mpr.Fields("CD_ITEM_VINCULADO").Value
                                                    End If
                                                    Rst_Mpr.MoveNext()
                                                Loop
                                                CDS_MPR = CDS_MPR & ")"

                                                frm_Principal.st_Status.Text = "Aguarde... Buscando Custo Serviço."
                                                System.Windows.Forms.Application.DoEvents()
                                                ' Adds up the costs stored for those order items,
                                                ' which were refreshed earlier when
                                                ' bln_Atualiza_Custo_MP was set.
                                                Valor_Custo_Material_Servico = Sum_Campo_Tabela("VL_CUSTO_MATERIA_PRIMA", "TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM = " & lbl_Cod.Text & " AND " & CDS_MPR)
                                            End If
                                            .Close()
                                        End With
                                        Rst_Mpr = Nothing
                                        ' VL_CUSTO_OS is written only for flagged services. If no
                                        ' pairs were found, it takes the 0 set at the start of the
                                        ' row.
                                        .Fields("VL_CUSTO_OS").Value = CDbl(Valor_Custo_Material_Servico)
                                    End If

                                    ' Writes the new row through ADO on the same connection,
                                    ' inside the open transaction.
                                    .Update()
                                End With

                                Rst_Dados_Gravar_Orcamento_Servico.MoveNext()
                                Documento_Contador = Documento_Contador + 1
                            Loop
                        End If

                        Rst_Gravar_Orcamento_Servico = Nothing

                        .Close()
                    End With
                    Rst_Dados_Gravar_Orcamento_Servico = Nothing

            End Select

            ' With X_Finalizar_OS_Gerar_Orcamento on, the order's CD_STATUS is set to 2 in the
            ' same transaction, so a later failure undoes this as well.
            If X_Finalizar_OS_Gerar_Orcamento = True Then
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Ordem de Serviço"
                System.Windows.Forms.Application.DoEvents()

                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & lbl_Cod.Text)
                GravarMD5($"CD_ORDEM = {lbl_Cod.Text}", "TBL_ORDEM_SERVICO", "")
            End If

            ' Stock is checked while the transaction is still open. A False result rolls back the
            ' header, the items, the services and the status change together.
            If Calcula_Estoque_OS(lbl_Cod.Text, Me, False, X_Valida_Estoque_Materia_Prima) = False Then
                Call Transacao_Cancelar(Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' Commits everything. The success message and the navigation below happen only after a
            ' committed write.
            If Transacao_Finalizar(Me) = False Then Exit Sub
            Call Loading_Fim()
            MsgBox("ORÇAMENTO-DAV GERADO COM SUCESSO, NÚMERO DE LANÇAMENTO: " & novo_codigo, 64, My.Application.Info.Title)

            ' Codigo_Pesquisado is shared state. It is first set to the order code so Localizar
            ' reloads the order, showing any new status. It is then set to the new quotation code
            ' for the quotation screen.
            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()
            Codigo_Pesquisado = novo_codigo
            If Codigo_Pesquisado > 0 Then
                frm_Nome = "CHAMOU_CADASTRO"
                ' Any open instance of either quotation form is disposed so that
                ' Get_Tela_Padrao(1) opens a fresh one for the new code.
                If Not frm_Orcamentos.IsDisposed Then frm_Orcamentos.Dispose()
                If Not frm_Orcamentos_Balcao.IsDisposed Then frm_Orcamentos_Balcao.Dispose()
                Call Get_Tela_Padrao(1)
            End If
            novo_codigo = 0
        Catch ex As Exception
            ' The rollback has its own Try, so a failure while cancelling does not hide the
            ' original error, which is still passed to Trata_Erros.
            Try
                Call Transacao_Cancelar(Me)
            Catch
            End Try
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
