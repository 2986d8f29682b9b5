' Supports the quote items form by building the SQL for the item grid, renumbering a quote's
' items, preparing the form's grids, loading user, company and branch settings, and working out
' the ICMS rate for the current product. Every database step goes through the shared connection
' cnBanco and a client-side ADODB recordset opened by Abrir_RecordSet. The settings loaders write
' shared variables that later code reads: decimal places, control flags, discount limit and
' default warehouse. Carrega_Configuracoes_Filial and Alinha_Header need the named grid columns to
' exist already. Each method catches its own exceptions and passes them to Trata_Erros instead of
' raising them, so callers carry on with whatever state was reached.
Imports System.Text

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the query text for the item grid: the rows of the quote typed in ed_Orcamento,
    ''' ordered by CD_ITEM. The database computes VL_LIQUIDO as VL_TOTAL minus VL_DESCONTO, so a
    ''' 100.00 total with a 15.00 discount shows 85.00. IIF turns the X_CANCELADO flag into the text
    ''' 'Sim' or 'Não'.
    ''' </summary>
    Private Function RetornarSqlPesquisaItensDav() As String
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT CD_ID, ")
        sql.AppendLine("       CD_ITEM, ")
        sql.AppendLine("       CD_MATERIAL, ")
        sql.AppendLine("       CD_USUARIO, ")
        sql.AppendLine("       CD_USUARIOAT, ")
        sql.AppendLine("       DS_MATERIAL, ")
        sql.AppendLine("       DS_UNIDADE, ")
        sql.AppendLine("       DS_SUBDEPARTAMENTO, ")
        sql.AppendLine("       DS_DEPARTAMENTO, ")
        sql.AppendLine("       CD_IDENTIFICACAO, ")
        sql.AppendLine("       DT_CADASTRO, ")
        sql.AppendLine("       DT_ATUALIZACAO, ")
        sql.AppendLine("       NR_QUANTIDADE, ")
        sql.AppendLine("       VL_UNITARIO, ")
        sql.AppendLine("       VL_TOTAL, ")
        sql.AppendLine("       AL_IPI, ")
        sql.AppendLine("       AL_ICMS, ")
        sql.AppendLine("       VL_IPI, ")
        sql.AppendLine("       VL_ICMS, ")
        sql.AppendLine("       CD_ID, ")
        sql.AppendLine("       DS_MOTIVO_VL_UNITARIO, ")
        sql.AppendLine("       CD_LOTE, ")
        sql.AppendLine("       VL_DESCONTO, ")
        sql.AppendLine("       PR_DESCONTO, ")
        sql.AppendLine("       DS_OBS, ")
        sql.AppendLine("       X_PROMOCAO, ")
        sql.AppendLine("       CD_TABELA_PRECO, ")
        sql.AppendLine("       (VL_TOTAL - VL_DESCONTO) AS VL_LIQUIDO, ")
        sql.AppendLine("       DT_ENTREGA, ")
        sql.AppendLine("       DS_LOGIN_AUTORIZOU_DESCONTO, ")
        sql.AppendLine("       VL_BASE_ICMS, ")
        sql.AppendLine("       VL_BASE_ICMS_SUBST, ")
        sql.AppendLine("       VL_ICMS_SUBST, ")
        sql.AppendLine("       CD_INTELIGENTE, ")
        sql.AppendLine("       VL_UNITARIO_MOEDA, ")
        sql.AppendLine("       VL_TOTAL_MOEDA, ")
        sql.AppendLine("       IIF (X_CANCELADO = 1, 'Sim', 'Não') AS Cancelado")
        sql.AppendLine("FROM   DBO.SEL_ORCAMENTOS_ITENS ")
        ' The quote number goes through NumeroSql, so only an integer literal is placed in the
        ' WHERE clause. Text that is not numeric throws here and no query is returned.
        sql.AppendLine($"WHERE  CD_ORCAMENTO = {NumeroSql(ed_Orcamento.Text)} ")
        sql.AppendLine("ORDER  BY CD_ITEM ")

        Return sql.ToString

    End Function

    ''' <summary>
    ''' CLng parses the text, then the number is written with the invariant culture, so the result
    ''' has only digits and an optional minus sign, with no group separators. Empty, non-numeric or
    ''' out-of-range text makes CLng throw, and a fractional value is rounded to a whole number.
    ''' </summary>
    Private Shared Function NumeroSql(valor As String) As String
        Return CLng(valor).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Renumbers the current quote's items so CD_ITEM runs 1, 2, 3 and so on in the existing order.
    ''' For example, items 1, 3, 4 become 1, 2, 3. Each UPDATE finds its row by the old CD_ITEM that
    ''' the client-side recordset read before any change.
    ''' </summary>
    Private Sub Atualiza_Item()
        Try
            Dim RsAuxiliar As New ADODB.Recordset
            Dim Sql As String
            Dim Seq As Integer

            With RsAuxiliar
                .ActiveConnection = cnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Dim Orcamento As String = NumeroSql(ed_Orcamento.Text)
                Sql = "SELECT * FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = " & Orcamento & ") ORDER BY CD_ITEM"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsAuxiliar, Sql)
                Sql = String.Empty
                ' For a quote with no items, nothing is updated and GravarMD5 is not called.
                If .RecordCount > 0 Then
                    Seq = 1
                    .MoveFirst()
                    Do While Not .EOF
                        ' Rows are visited in ascending CD_ITEM order. With distinct positive item
                        ' numbers, the new number Seq is never above the row's old number, so it
                        ' cannot land on a row that is still waiting to be renumbered. If two rows
                        ' share one CD_ITEM, this UPDATE changes both of them.
                        cnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS SET CD_ITEM = " & Seq & " WHERE (CD_ORCAMENTO = " & Orcamento & ") AND (CD_ITEM = " & NumeroSql(CStr(.Fields("CD_ITEM").Value)) & ")")
                        Seq = Seq + 1
                        .MoveNext()
                    Loop
                    ' Runs only after at least one row was renumbered, with the same quote filter
                    ' used in the updates.
                    GravarMD5(($"CD_ORCAMENTO = {Orcamento}"), "TBL_ORCAMENTOS_ITENS", "")
                End If
                .Close()
            End With
            RsAuxiliar = Nothing

        Catch ex As Exception
            ' The exception is not raised again, so the caller continues with whatever part of the
            ' renumbering had already been carried out.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets header alignment by content: codes, dates and units are centred, descriptions are
    ''' left-aligned and quantities and values are right-aligned. It also makes several columns
    ''' visible. Every lookup is by column name, so a name missing from a grid throws and sends
    ''' control to the Catch block.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            '-### Detalhamento ###
            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_UNITARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_LIQUIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_DESCONTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("DS_UNIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DT_ENTREGA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            '-### Ultimos Orçamentos ###
            dgv_Ultimos_Orcamentos.Columns("DT_EMISSAO_ULTIMOS_ORCAMENTOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Ultimos_Orcamentos.Columns("VL_UNITARIO_ULTIMOS_ORCAMENTOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Ultimos_Orcamentos.Columns("NR_QUANTIDADE_ULTIMOS_ORCAMENTOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Ultimos_Orcamentos.Columns("VL_TOTAL_ULTIMOS_ORCAMENTOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Ultimos_Orcamentos.Columns("VL_TOTAL_ULTIMOS_ORCAMENTOS").Visible = True

            '-### Orcamentos por Cliente ###
            dgv_Orcamentos_Clientes.Columns("DT_EMISSAO_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Orcamentos_Clientes.Columns("DS_STATUS_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Orcamentos_Clientes.Columns("VL_TOTAL_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            '-### Ultima Venda ###
            dgv_UltimaVenda.Columns("DS_ENTIDADE_ULTIMA_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_UltimaVenda.Columns("DT_EMISSAO_ULTIMA_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_UltimaVenda.Columns("VL_UNITARIO_ULTIMA_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_UltimaVenda.Columns("NR_QUANTIDADE_ULTIMA_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_UltimaVenda.Columns("VL_TOTAL_ULTIMA_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_UltimaVenda.Columns("VL_TOTAL_ULTIMA_NF").Visible = True

            '-### Ordens de Compra ###
            dgv_OrdemCompra.Columns("CD_ORDEM_COMPRA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_OrdemCompra.Columns("CD_ORDEM_COMPRA").Visible = True
            dgv_OrdemCompra.Columns("CD_ENTIDADE_OC").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_OrdemCompra.Columns("CD_ENTIDADE_OC").Visible = True
            dgv_OrdemCompra.Columns("DS_ENTIDADE_OC").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_OrdemCompra.Columns("DS_ENTIDADE_OC").Visible = True
            dgv_OrdemCompra.Columns("CD_MATERIAL_OC").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_OrdemCompra.Columns("CD_MATERIAL_OC").Visible = True
            dgv_OrdemCompra.Columns("DS_MATERIAL_OC").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_OrdemCompra.Columns("DS_MATERIAL_OC").Visible = True
            dgv_OrdemCompra.Columns("NR_QUANTIDADE_OC").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_OrdemCompra.Columns("NR_QUANTIDADE_OC").Visible = True
            dgv_OrdemCompra.Columns("DT_ENTREGA_OC").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_OrdemCompra.Columns("DT_ENTREGA_OC").Visible = True


            '-- Retirar o AutoGenerateColumns dos Grids --'
            dgv_Detalhamento.AutoGenerateColumns = False
            dgv_Historico_Alteracoes.AutoGenerateColumns = False
            dgv_Contas_AReceber.AutoGenerateColumns = False
            dgv_Ultimos_Orcamentos.AutoGenerateColumns = False
            dgv_Orcamentos_Clientes.AutoGenerateColumns = False
            dgv_Pedidos_Itens.AutoGenerateColumns = False
            dgv_UltimaVenda.AutoGenerateColumns = False
            dgv_OrdemCompra.AutoGenerateColumns = False

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the logged-in user's flags and maximum discount into shared variables, using the row
    ''' matching Codigo_Usuario. The fields are read without checking RecordCount, so a missing user
    ''' row raises an error into the Catch block and the earlier values stay in place.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Usuario()
        Try
            ' This message goes to the main form's status bar, while the other loaders use this
            ' form's st_Status. DoEvents lets the label repaint before the blocking query runs.
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações do Usuário."
            Application.DoEvents()

            Dim RsAuxiliar As New ADODB.Recordset
            Dim Sql As String = ""

            With RsAuxiliar
                .ActiveConnection = cnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT X_PERMITIR_INFORMAR_ALMOXARIFADO, X_ALTERA_VALOR_ORCAMENTO, PR_MAXIMO_DESCONTO_SAIDAS FROM DBO.TBL_USUARIOS WHERE CD_CODUSUARIO = " & Codigo_Usuario
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsAuxiliar, Sql)
                Sql = String.Empty

                X_Altera_Valor_Orcamento = .Fields("X_ALTERA_VALOR_ORCAMENTO").Value
                Pr_Maximo_Desconto_Usuario = .Fields("PR_MAXIMO_DESCONTO_SAIDAS").Value
                X_Permitir_Usuario_Almoxarifado = .Fields("X_PERMITIR_INFORMAR_ALMOXARIFADO").Value

                .Close()
            End With
            RsAuxiliar = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the company's lot and warehouse control flags and stores them as the integers 1 or 0,
    ''' so later code can test them numerically.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Empresa()
        Try
            st_Status.Text = "Aguarde... Carregando Configurações Empresa."
            Application.DoEvents()

            Dim RsAuxiliar As New ADODB.Recordset
            Dim Sql As String = ""

            With RsAuxiliar
                .ActiveConnection = cnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT X_USA_CONTROLE_LOTES, X_USA_CONTROLE_ALMOXARIFADO FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsAuxiliar, Sql)
                Sql = String.Empty

                If .Fields("X_USA_CONTROLE_LOTES").Value = True Then
                    Usa_Controle_por_Lote = 1
                Else
                    Usa_Controle_por_Lote = 0
                End If

                If .Fields("X_USA_CONTROLE_ALMOXARIFADO").Value = True Then
                    Usa_Controle_por_Almoxarifado = 1
                Else
                    Usa_Controle_por_Almoxarifado = 0
                End If

                .Close()
            End With
            RsAuxiliar = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the branch's decimal places for quantity and unit value, and its default warehouse. If
    ''' the branch has no row, both decimal counts are set to 2. If the row exists but a count is
    ''' not numeric, the earlier value of that count is kept.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()
        Try
            st_Status.Text = "Aguarde... Carregando Configurações Filial."
            Application.DoEvents()

            Dim RsAuxiliar As New ADODB.Recordset
            Dim Sql As String = ""

            With RsAuxiliar
                .ActiveConnection = cnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO, CD_ALMOXARIFADO_PADRAO, DS_ALMOXARIFADO_PADRAO FROM DBO.SEL_EMPRESAS_FILIAIS_PESQUISA WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsAuxiliar, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    If IsNumeric(.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value) Then
                        Numero_Casas_Decimais_Quantidade = .Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value
                    End If

                    If IsNumeric(.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value) Then
                        Numero_Casas_Decimais_Vl_Unitario = .Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value
                    End If
                Else
                    Numero_Casas_Decimais_Quantidade = 2
                    Numero_Casas_Decimais_Vl_Unitario = 2
                End If

                ' Builds a .NET numeric format string such as "n3", so 1234.5 shows as 1,234.500
                ' under the current culture. A count of zero or less leaves the column's existing
                ' format unchanged.
                If Numero_Casas_Decimais_Quantidade > 0 Then
                    dgv_Detalhamento.Columns("NR_QUANTIDADE").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Quantidade
                End If

                If Numero_Casas_Decimais_Vl_Unitario > 0 Then
                    dgv_Detalhamento.Columns("VL_UNITARIO").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Vl_Unitario
                End If

                ' The default warehouse code and description are replaced only when a branch row
                ' exists and its code is numeric. Otherwise the previous values remain.
                If .RecordCount > 0 AndAlso IsNumeric(.Fields("CD_ALMOXARIFADO_PADRAO").Value) Then
                    Cod_Almoxarifado_Padrao = .Fields("CD_ALMOXARIFADO_PADRAO").Value
                    Ds_Almoxarifado_Padrao = .Fields("DS_ALMOXARIFADO_PADRAO").Value
                End If

                .Close()
            End With
            RsAuxiliar = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills txt_AliquotaICMS for the product in txt_Produto and the client on frm_Orcamentos. The
    ''' steps run in order and each later step can override the earlier ones. First comes the
    ''' material's own in-state rate or a table rate chosen by state and exemption, then the
    ''' empresa/filial detail rate when the client and branch states match. Last, a positive
    ''' user-informed Aliquota_ICMS replaces everything.
    ''' </summary>
    Private Sub Get_Aliquota_ICMS()
        Try
            ' When the product field is not numeric, the rate field and status text are left
            ' unchanged.
            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            Dim UF_Entidade As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_UF", "SEL_CLIENTES", "CD_ENTIDADE = " & NumeroSql(frm_Orcamentos.txt_Cliente.Text), "", "", False)
            Dim UF_Filial As String = frm_Principal.st_UF.Text
            ' Set to 0 only when the client's NR_IE equals "ISENTO" exactly, and to 1 otherwise.
            ' It is used below to choose between the outside-state and inside-state rate columns.
            Dim estadualIsento As Long = 0

            'Se a Inscrição Estadual do Cliente for 'ISENTO', a Aliquota utilizada é a de 'DENTRO DO ESTADO'.
            st_Status.Text = "Aguarde... Pesquisando Inscrição Estadual da Entidade."
            Application.DoEvents()
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & NumeroSql(frm_Orcamentos.txt_Cliente.Text), "", "", False) = "ISENTO" Then
                estadualIsento = 0
            Else
                estadualIsento = 1
            End If

            txt_AliquotaICMS.Enabled = True
            lab_AliquotaICMS.Enabled = True

            '-- Verifica se a Filial e a Entidade estão DENTRO ou FORA do ESTADO --'
            If Verifica_UF_Filial_Entidade(frm_Orcamentos.ed_Filial.Text, frm_Orcamentos.txt_Cliente.Text) Then
                '-- Antes de Pesquisar se é DENTRO ou FORA do ESTADO, procuro a aliquota na tabela TBL_MATERIAIS --'
                st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Material."
                Application.DoEvents()
                txt_AliquotaICMS.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "AL_ICMS_DENTRO_UF", "TBL_MATERIAIS", "CD_MATERIAL = " & NumeroSql(txt_Produto.Text), "", "", False)
                ' CDbl throws if the lookup returned empty or non-numeric text. That error goes to
                ' the Catch block, skipping the later steps and leaving the "Aguarde..." status on
                ' screen.
                If CDbl(txt_AliquotaICMS.Text) <= 0 Then
                    '-- Tabela por tabela de DENTRO ou FORA do ESTADO --'
                    If Verifica_UF_Filial_Entidade(frm_Orcamentos.ed_Filial.Text, frm_Orcamentos.txt_Cliente.Text) Then
                        st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                        Application.DoEvents()
                        ' These state lookups are keyed by the quote code in
                        ' frm_Orcamentos.lbl_Cod, not by the product.
                        txt_AliquotaICMS.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_FILIAL_ORCAMENTOS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text, "", "", False)
                    Else
                        st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                        Application.DoEvents()
                        '-- Qdo a Entidade não for ISENTA, o valor do ICMS passa a ser o ICMS FORA do ESTADO --'
                        If estadualIsento = 1 Then
                            txt_AliquotaICMS.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text, "", "", False)
                        Else
                            txt_AliquotaICMS.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text, "", "", False)
                        End If
                    End If
                End If
            Else
                ' In this branch no material rate is looked up, so the test reads whatever text
                ' txt_AliquotaICMS already holds.
                If CDbl(txt_AliquotaICMS.Text) <= 0 Then
                    '-- Tabela por tabela de DENTRO ou FORA do ESTADO --'
                    If Verifica_UF_Filial_Entidade(frm_Orcamentos.ed_Filial.Text, frm_Orcamentos.txt_Cliente.Text) Then
                        st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                        Application.DoEvents()
                        txt_AliquotaICMS.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_FILIAL_ORCAMENTOS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text, "", "", False)
                    Else
                        st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                        Application.DoEvents()
                        '-- Qdo a Entidade não for ISENTA, o valor do ICMS passa a ser o ICMS FORA do ESTADO --'
                        If estadualIsento = 1 Then
                            txt_AliquotaICMS.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text, "", "", False)
                        Else
                            txt_AliquotaICMS.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text, "", "", False)
                        End If
                    End If
                End If
            End If

            '-- Pesquisa o ICMS por detalhamento Empresa/Filial --'
            If UF_Entidade = UF_Filial Then
                Dim AliquotaICMS As String = Get_ICMS_Detalhamento_Empresa_Filial(txt_Produto.Text)
                If IsNumeric(AliquotaICMS) Then
                    txt_AliquotaICMS.Text = AliquotaICMS
                End If
            End If

            '-- Se o Usuário informou uma Aliquota ICMS
            If Not IsNumeric(Aliquota_ICMS) Then
                Aliquota_ICMS = 0
            End If
            If CDbl(Aliquota_ICMS) > 0 Then
                txt_AliquotaICMS.Text = Aliquota_ICMS
            End If

            ' Reached only when no lookup above threw, so "Pronto." means the whole chain
            ' finished.
            Formata_Campos()
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
