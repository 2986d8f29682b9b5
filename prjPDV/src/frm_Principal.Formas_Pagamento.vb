' Loads payment methods into combo boxes, looks up products by the typed code, and prepares the
' payment selection when a DAV or pre-sale is imported into the PDV. Payment combo items and the
' Vetor_Forma_Pagamento array are kept in step, so combo index i matches array slot i, and each
' routine that rebuilds one also rebuilds the other. txt_Codigo_Barra is both the search input and
' the place the chosen material code is read back from. Status text goes to st_Status, and caught
' exceptions are passed to Trata_Erros with the method name.
Imports System.Text
Imports Mivorio.Empresarial.DBO
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "'PROCEDIMENTOS E FUNÇÕES"

    ''' <summary>
    ''' Fills the combo from the payment-methods table using the filter chosen by X_Tipo_Consulta.
    ''' Only type 0 rebuilds Vetor_Forma_Pagamento from the query, so types 1 and 2 leave the array
    ''' from the last type-0 load in place. When the query returns no rows, any type gets four fixed
    ''' entries and a matching four-slot array.
    ''' </summary>
    Public Sub Carrega_Formas_Pagamento(ByVal Combo_FrPagto As ComboBox, ByVal X_Tipo_Consulta As Integer)

        Try
            Dim X_Sql As String = String.Empty
            Dim X_Cd_Frm_Pagamento As Integer = Combo_FrPagto.SelectedIndex
            st_Status.Text = "Aguarde... Buscando Formas De Pagamento."
            Dim X_Cont As Long
            ' Only values 0, 1 and 2 build a query. All three require X_PDV = 1 and X_ATIVO = 1,
            ' and they differ only in the X_TEF condition.
            Select Case X_Tipo_Consulta
                Case 0 'FORMAS PAGAMENTO PDV - ECF
                    X_Sql = "SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO_ECF FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE X_PDV = 1 AND X_ATIVO = 1"
                Case 1 'FORMAS PAGAMENTO PDV - TEF
                    X_Sql = "SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO_ECF FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE X_PDV = 1 AND X_TEF = 1 AND X_ATIVO = 1"
                Case 2 'FORMAS PAGAMENTO PDV - DIFERENTE ECF | TEF
                    X_Sql = "SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO_ECF FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE X_PDV = 1 AND X_TEF = 0 AND X_ATIVO = 1"
            End Select
            Combo_FrPagto.Items.Clear()
            Dim Forma_Pagamento As List(Of Object) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(X_Sql)

            ' Fallback list: ReDim (3) gives slots 0 to 3, one for each of the four items added,
            ' in the same order.
            If Not Forma_Pagamento.Any() Then
                Combo_FrPagto.Items.Add("1 - DINHEIRO")
                Combo_FrPagto.Items.Add("2 - CARTÃO")
                Combo_FrPagto.Items.Add("3 - CHEQUE")
                Combo_FrPagto.Items.Add("4 - TICKET")
                ReDim Vetor_Forma_Pagamento(3)
                Vetor_Forma_Pagamento(0) = "DINHEIRO"
                Vetor_Forma_Pagamento(1) = "CARTÃO"
                Vetor_Forma_Pagamento(2) = "CHEQUE"
                Vetor_Forma_Pagamento(3) = "TICKET"
            Else
                X_Cont = 0
                ' Sizes the array to the row count. For example, 5 rows give ReDim (4) and slots 0
                ' to 4, which X_Cont fills in the same order as the combo items.
                If X_Tipo_Consulta = 0 Then ReDim Vetor_Forma_Pagamento((Forma_Pagamento.Count - 1))

                For Each linha As Object In Forma_Pagamento
                    Combo_FrPagto.Items.Add(linha.CD_FORMA_PAGAMENTO & " - " & linha.DS_FORMA_PAGAMENTO)
                    If X_Tipo_Consulta = 0 Then
                        ' A null ECF description is stored as an empty string, so no slot holds
                        ' Nothing.
                        Vetor_Forma_Pagamento(X_Cont) = If(linha.DS_FORMA_PAGAMENTO_ECF IsNot Nothing, linha.DS_FORMA_PAGAMENTO_ECF, "")
                        X_Cont += 1
                    End If
                Next
            End If

            ' Restores the old index only while it is still within range. With 2 saved and 3
            ' items, item 2 is reselected. With 2 saved and 2 items, nothing is selected. A saved
            ' -1 stays -1.
            If X_Cd_Frm_Pagamento < Combo_FrPagto.Items.Count Then Combo_FrPagto.SelectedIndex = X_Cd_Frm_Pagamento
            st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Picks a search type from the lbl_Codigo_Pesquisa text, or from an existing PDV item when
    ''' CodigoItem is not zero. It then queries active PDV products of the current branch with the
    ''' filter from MontarFiltroPesquisarProduto. If there are no hits, it may retry by
    ''' identification code. Several hits open a chooser form. Returns the product, or Nothing; the
    ''' not-found path also clears the input and sets X_CancelaDesconto_Item.
    ''' </summary>
    Private Function PesquisarProduto(ByVal CodigoItem As Integer) As Produto

        Dim produtoEncontrado As Boolean = False
        Dim X_Filtro As String = ""
        Dim PesquiuProduto As Boolean = False
        Dim _TipoPesquisar As TipoPesquisarProduto
        Dim produtos As List(Of Produto)
        Dim produto As Produto = Nothing
        Pesquisou_Produto_Balanca_Codigo_Multipo = False


        If CodigoItem = 0 Then
            Select Case lbl_Codigo_Pesquisa.Text
                Case "CÓDIGO BALANÇA"
                    _TipoPesquisar = TipoPesquisarProduto.tcpCodigoBalanca
                Case "CÓDIGO BARRAS"
                    _TipoPesquisar = TipoPesquisarProduto.tcpCodigoBarras
                Case "CÓDIGO MÚLTIPLO"
                    ' Under CÓDIGO MÚLTIPLO the input length decides the route. For example,
                    ' "12345" (5 characters) is searched as an identification code.
                    If Len(txt_Codigo_Barra.Text) < 11 Then
                        _TipoPesquisar = TipoPesquisarProduto.tcpCodigoIdentificacaoProduto
                    ElseIf Len(txt_Codigo_Barra.Text) = 13 AndAlso Mid(txt_Codigo_Barra.Text, 1, 1) = "2" Then
                        _TipoPesquisar = TipoPesquisarProduto.tcpCodigoBalanca
                        Pesquisou_Produto_Balanca_Codigo_Multipo = True
                    ElseIf Len(txt_Codigo_Barra.Text) >= 11 Or Len(txt_Codigo_Barra.Text) <= 14 Then 'pesquisar produtos que existe o código de barras ou estejam cadastrados no código de identificação do produto
                        _TipoPesquisar = TipoPesquisarProduto.tcpCodigoBarras
                    End If

                Case "CÓDIGO PRODUTO"
                    _TipoPesquisar = TipoPesquisarProduto.tcpCodigoProduto
                ' When the label matches none of the cases, a type is set only if a pre-sale, DAV
                ' or service-order DAV is open. Otherwise _TipoPesquisar keeps its default enum
                ' value.
                Case Else
                    If Cd_Pre_Venda > 0 Or Cd_DAV > 0 Or Cd_DAV_OS > 0 Then
                        _TipoPesquisar = TipoPesquisarProduto.tcpCodigoProduto
                    End If
            End Select
        Else
            txt_Codigo_Barra.Text = retornarValorConsulta(Of String)(String.Format("SELECT CD_MATERIAL FROM DBO.TBL_PDV_ITENS WHERE CD_ID = {0}",
                                                                                    CodigoItem),
                                                                     -1, False)
            _TipoPesquisar = TipoPesquisarProduto.tcpCodigoProduto
        End If

        If MontarFiltroPesquisarProduto(X_Filtro, _TipoPesquisar) Then

            Dim X_Sql As New StringBuilder
            X_Sql.AppendLine("SELECT MATERIAIS.CD_MATERIAL, MATERIAIS.NR_PERCENTUAL_COMISSAO, MATERIAIS.DS_MATERIAL_NF, MATERIAIS.VL_VENDA, ")
            X_Sql.AppendLine("       MATERIAIS.CD_CODBARRA, MATERIAIS.NR_ESTOQUE_DISPONIVEL, MATERIAIS.IM_FOTO, MATERIAIS.X_SERVICO, ")
            X_Sql.AppendLine("       MATERIAIS.NR_PERCENTUAL_COMISSAO, MATERIAIS.DS_ABREVIATURA, MATERIAIS.CD_CEST, MATERIAIS.CD_NCM, ")
            X_Sql.AppendLine("       ISNULL(MATERIAIS_ICMS_EMPRESA_FILIAL.CD_CME_DUF,0) as CD_CME_DUF, CME.DS_CME AS DS_CME_DUF, ")
            X_Sql.AppendLine("       ISNULL(MATERIAIS_ICMS_EMPRESA_FILIAL.NR_SITTRIBUTARIA_ECF, MATERIAIS.NR_SITTRIBUTARIA_ECF) AS NR_SITTRIBUTARIA_ECF, ")
            X_Sql.AppendLine("       ISNULL(MATERIAIS_ICMS_EMPRESA_FILIAL.AL_ICMS, MATERIAIS.AL_ICMS_DENTRO_UF) AS AL_ICMS_DENTRO_UF ")
            X_Sql.AppendLine("  FROM DBO.SEL_MATERIAIS_ESTOQUE_PDV MATERIAIS WITH (NOLOCK) ")
            X_Sql.AppendLine("  LEFT JOIN TBL_MATERIAIS_ICMS_EMPRESA_FILIAL MATERIAIS_ICMS_EMPRESA_FILIAL WITH (NOLOCK) ")
            X_Sql.AppendLine("    ON MATERIAIS.CD_MATERIAL = MATERIAIS_ICMS_EMPRESA_FILIAL.CD_MATERIAL ")
            X_Sql.AppendLine("   AND MATERIAIS.CD_FILIAL = MATERIAIS_ICMS_EMPRESA_FILIAL.CD_FILIAL ")
            X_Sql.AppendLine("  LEFT JOIN TBL_CME CME WITH (NOLOCK) ")
            X_Sql.AppendLine("    ON MATERIAIS_ICMS_EMPRESA_FILIAL.CD_CME_DUF = CME.CD_CME ")
            X_Sql.AppendLine(" WHERE (MATERIAIS.X_EXIBIR_PDV = 1) ")
            X_Sql.AppendLine(String.Format("  AND (MATERIAIS.CD_FILIAL = {0}) ", Codigo_Filial))
            X_Sql.AppendLine("   AND (MATERIAIS.X_ATIVO = 1) ")
            ' CD_FILIAL_MATERIAL is a semicolon list. Wrapping it in ';' makes matches exact. For
            ' branch 3, "1;3" becomes ";1;3;" and matches "%;3;%", while "13;31" becomes ";13;31;"
            ' and does not. A null or empty list allows every branch.
            X_Sql.AppendLine(String.Format("  AND (CONCAT(';', CD_FILIAL_MATERIAL, ';') LIKE '%;{0};%' OR CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '')", Codigo_Filial))
            ' X_Filtro is appended after the base conditions, so it narrows the result to the code
            ' being searched.
            produtos = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Produto)($"{X_Sql.ToString()} {X_Filtro}")

            If (produtos Is Nothing OrElse produtos.Count = 0) AndAlso (lbl_Codigo_Pesquisa.Text = "CÓDIGO BARRAS" Or Pesquisou_Produto_Balanca_Codigo_Multipo) AndAlso X_Pesquisar_Codigo_Identificacao Then
                Dim _filtroCodigoIdentificacao As String = Get_Materiais_Codigo_Identificacao(txt_Codigo_Barra.Text, False, "MATERIAIS")
                If Not String.IsNullOrWhiteSpace(_filtroCodigoIdentificacao) Then
                    ' Skips the first four characters of the returned filter before wrapping it in
                    ' AND (...). This query uses the base SQL without X_Filtro.
                    produtos = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Produto)($"{X_Sql} AND ({Mid(_filtroCodigoIdentificacao, 5, Len(_filtroCodigoIdentificacao))})")
                End If
            End If

            If produtos IsNot Nothing AndAlso produtos.Count > 0 Then
                ' For duplicates, the form name and filter are handed to the chooser through
                ' frm_Nome and txt_DescCampo. After it returns, a blank input means no choice was
                ' made. DefinirLabelPesquisa runs and the not-found message is suppressed.
                ' Otherwise the product whose CD_MATERIAL equals the input is picked. If none
                ' matches, produto stays Nothing, yet produtoEncontrado is still set, so no
                ' message appears.
                If produtos.Count > 1 Then
                    MsgBox($"EXISTEM MAIS QUE 01 PRODUTO COM O CÓDIGO INFORMADO!{vbNewLine}UMA NOVA PESQUISA SERÁ DISPONIBILIZADA PARA SELECIONAR O MATERIAL.", vbExclamation, My.Application.Info.Title)
                    frm_Nome = Me.Name
                    txt_DescCampo = X_Filtro
                    Centra_Pesquisa_Sem_Maximizar(frm_PesqCod_Barras_Materiais_Duplicados)
                    If Trim(txt_Codigo_Barra.Text) = "" Then
                        DefinirLabelPesquisa()
                        PesquiuProduto = True
                    Else
                        produto = produtos.Find(Function(x) x.CD_MATERIAL = txt_Codigo_Barra.Text)
                    End If
                Else
                    produto = produtos.First()
                    If produto.CD_CODBARRA IsNot Nothing AndAlso (IsNumeric(produto.CD_CODBARRA) And Len(produto.CD_CODBARRA) <= 14) Then
                        produto.CodigoProdutoECF = produto.CD_CODBARRA
                    End If
                End If
                If produto IsNot Nothing AndAlso produto.CodigoProdutoECF Is Nothing Then produto.CodigoProdutoECF = txt_Codigo_Barra.Text
                produtoEncontrado = True
            End If
        Else
            PesquiuProduto = False
        End If

        ' Reached when the filter could not be built or no product matched. The input is cleared
        ' and focused for a new scan.
        If Not produtoEncontrado AndAlso Not PesquiuProduto Then
            Set_Mensagem("NENHUM PRODUTO COM ESTE CÓDIGO!", MsgBoxStyle.Exclamation)
            lbl_Produto.Text = "Nenhum Produto com este Código."
            X_CancelaDesconto_Item = True
            txt_Codigo_Barra.Text = ""
            txt_Codigo_Barra.Focus()
        End If

        Return produto

    End Function

    ''' <summary>
    ''' Optionally asks for confirmation, then reloads in this order: the cached payment lists, the
    ''' main combo with type 0 (which also rebuilds Vetor_Forma_Pagamento), then the ECF methods.
    ''' Answering No only updates the status texts. Both branches run the same reload steps.
    ''' </summary>
    Private Sub Recarregar_Forma_Pagamento(ByVal X_Exibir_Mensagem As Boolean)

        Try
            st_Status.Text = "Recarregar a Descrição do Meio de Pagamento?"
            lbl_Produto.Text = "Recarregar a Descrição do Meio de Pagamento?"
            If X_Exibir_Mensagem Then
                If MsgBox("DESEJA RECARREGAR A DESCRIÇÃO DO MEIO DE PAGAMENTO?",
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                          My.Application.Info.Title) = MsgBoxResult.Yes Then
                    st_Status.Text = "Aguarde... Recarregando a Descrição do Meio de Pagamento."
                    lbl_Produto.Text = "Aguarde... Recarregando a Descrição do Meio de Pagamento."

                    Buscas.CarregarFormasPagamento()
                    Carrega_Formas_Pagamento(Me.cmb_FormaPagamento, 0)
                    Carrega_Formas_Pagamento_ECF()
                    Me.Cursor = Cursors.Default

                    st_Status.Text = "Descrição do Meio de Pagamento Recarregada."
                    lbl_Produto.Text = "Descrição do Meio de Pagamento Recarregada."
                Else
                    st_Status.Text = "Descrição do Meio de Pagamento Não Foi Recarregada."
                    lbl_Produto.Text = "Descrição do Meio de Pagamento Não Foi Recarregada."
                End If
            Else
                st_Status.Text = "Aguarde... Recarregando a Descrição do Meio de Pagamento."
                lbl_Produto.Text = "Aguarde... Recarregando a Descrição do Meio de Pagamento."

                Buscas.CarregarFormasPagamento()
                Carrega_Formas_Pagamento(Me.cmb_FormaPagamento, 0)
                Carrega_Formas_Pagamento_ECF()
                Me.Cursor = Cursors.Default

                st_Status.Text = "Descrição do Meio de Pagamento Recarregada."
                lbl_Produto.Text = "Descrição do Meio de Pagamento Recarregada."
            End If
        Catch Ex As Exception
            st_Status.Text = "Descrição do Meio de Pagamento Não Foi Recarregada."
            lbl_Produto.Text = "Descrição do Meio de Pagamento Não Foi Recarregada."
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Re-enables the payment, client and seller fields. It then checks the current PDV row for a
    ''' DAV and for a pre-sale, and selects the payment method stored on each. For a DAV, it can
    ''' narrow the combo to that method plus its linked methods and lock the client and seller
    ''' fields.
    ''' </summary>
    Private Sub Get_Forma_Pagamento_Importacao()

        Try
            Dim rs As ADODB.Recordset

            If Not Variaveis.X_Permite_Alterar_FrPagto_Orcamento Then Recarregar_Forma_Pagamento(False)
            cmb_FormaPagamento.Enabled = True
            lab_FormaPagamento.Enabled = True

            lab_Cliente.Enabled = True
            lbl_Cliente.Enabled = True
            txt_Cliente.Enabled = True

            lab_Vendedor.Enabled = True
            lbl_Vendedor.Enabled = True
            ' Returns 0 when the PDV row has a pre-sale and 1 otherwise. Assigned to Enabled, 0
            ' becomes False and 1 becomes True, so the seller can be edited only without a
            ' pre-sale.
            Dim x_Usuario_PreVenda As Integer = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)($"SELECT CASE WHEN CD_PRE_VENDA IS NOT NULL THEN 0 ELSE 1 END FROM TBL_PDV WHERE CD_PDV = {st_PDV.Text}")
            txt_Vendedor.Enabled = x_Usuario_PreVenda

            st_Status.Text = "Aguarde... Verificando se Existe DAV."

            Dim x_Codigo As String = String.Empty
            x_Codigo = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_DAV", "TBL_PDV", "CD_PDV = " & st_PDV.Text, "", "", False)
            rs = New ADODB.Recordset
            Dim x_Sql As String = String.Empty

            ' IsNumeric guards against an empty or non-numeric CD_DAV, so the order query runs
            ' only for a real code.
            If IsNumeric(x_Codigo) Then
                With rs
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    x_Sql = " SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO FROM DBO.SEL_ORCAMENTOS WHERE CD_ORCAMENTO = " & x_Codigo & " AND X_PDV = 1"

                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, x_Sql)
                    x_Sql = String.Empty
                    If .RecordCount > 0 Then
                        Dim x_FrmPgt As Integer = cmb_FormaPagamento.SelectedIndex
                        cmb_FormaPagamento.SelectedIndex = cmb_FormaPagamento.FindString(rs.Fields("CD_FORMA_PAGAMENTO").Value & " - " & rs.Fields("DS_FORMA_PAGAMENTO").Value)
                        If Not Variaveis.X_Permite_Alterar_FrPagto_Orcamento Then
                            ' Both cached lists are filtered by the order's method code and by the
                            ' active and PDV flags.
                            Dim frmPgtos As IEnumerable(Of Forma_Pagamentos) = Lista_Forma_Pagamento.Where(Function(x) x.Codigo = rs.Fields("CD_FORMA_PAGAMENTO").Value AndAlso x.X_Ativo = 1 AndAlso x.X_PDV = 1)
                            Dim frmPgtoVinculada As IEnumerable(Of Forma_Pagamentos_Vinculadas) = Lista_Forma_Pagamento_Vinculadas.Where(Function(x) x.Codigo = rs.Fields("CD_FORMA_PAGAMENTO").Value AndAlso x.X_Ativo = 1 AndAlso x.X_PDV = 1)
                            If frmPgtos.Count > 0 Then
                                If frmPgtoVinculada.Count > 0 Then
                                    Dim Contador As Integer = 0
                                    cmb_FormaPagamento.Items.Clear()
                                    ' ReDim (Count) gives Count+1 slots. Slot 0 holds the order's
                                    ' own method and slots 1 to Count hold the linked ones. For
                                    ' example, 2 linked methods give slots 0 to 2, matching the
                                    ' three combo items.
                                    ReDim Vetor_Forma_Pagamento(frmPgtoVinculada.Count)
                                    cmb_FormaPagamento.Items.Add(frmPgtos.ElementAtOrDefault(0).Codigo & " - " & frmPgtos.ElementAtOrDefault(0).Descricao)
                                    Vetor_Forma_Pagamento(Contador) = frmPgtos.ElementAtOrDefault(0).Descricao_ECF

                                    Contador += 1
                                    For Each item In frmPgtoVinculada
                                        Vetor_Forma_Pagamento(Contador) = item.Descricao_ECF
                                        cmb_FormaPagamento.Items.Add(item.Codigo_Vinculado & " - " & item.Descricao_Vinculado)
                                        Contador += 1
                                    Next
                                    cmb_FormaPagamento.SelectedItem = x_FrmPgt
                                    Contador = 0
                                Else
                                    cmb_FormaPagamento.Enabled = False
                                    lab_FormaPagamento.Enabled = False
                                End If
                            End If
                            frmPgtos = Nothing
                            frmPgtoVinculada = Nothing
                        End If
                        cmb_FormaPagamento.SelectedIndex = cmb_FormaPagamento.FindString(rs.Fields("CD_FORMA_PAGAMENTO").Value & " - " & rs.Fields("DS_FORMA_PAGAMENTO").Value)
                        ' Once a DAV's payment row is found, the client and seller are fixed and
                        ' locked.
                        lab_Cliente.Enabled = False
                        lbl_Cliente.Enabled = False
                        txt_Cliente.Enabled = False
                        lab_Vendedor.Enabled = False
                        lbl_Vendedor.Enabled = False
                        txt_Vendedor.Enabled = False
                    End If
                    rs.Close()
                    rs = Nothing
                End With
            End If
            st_Status.Text = "Aguarde... Verificando se Existe PreVenda."

            Dim x_Codigo_Pre_Venda As String = String.Empty

            ' The pre-sale check runs after the DAV check regardless of its result. If both exist,
            ' the pre-sale's method is selected last and wins.
            x_Codigo_Pre_Venda = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_PRE_VENDA", "TBL_PDV", "CD_PDV = " & st_PDV.Text, "", "", False)
            If IsNumeric(x_Codigo_Pre_Venda) Then
                rs = New ADODB.Recordset
                With rs
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    x_Sql = " SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO FROM DBO.SEL_PDV_PRE_VENDA WHERE CD_PRE_VENDA = " & x_Codigo_Pre_Venda & " AND X_PDV = 1"

                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, x_Sql)
                    x_Sql = String.Empty
                    If .RecordCount > 0 Then

                        ' Only the selection changes here. The combo and array are not narrowed
                        ' the way they are for a DAV.
                        cmb_FormaPagamento.SelectedIndex = cmb_FormaPagamento.FindString(.Fields("CD_FORMA_PAGAMENTO").Value & " - " & .Fields("DS_FORMA_PAGAMENTO").Value)
                    End If
                    rs.Close()
                    rs = Nothing
                End With
            End If
            x_Sql = Nothing
            x_Codigo = Nothing
            x_Codigo_Pre_Venda = Nothing
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub ZerarCmbFormaPagamento()

        ' And binds tighter than Or, so this reads (Cd_DAV_OS = 0 And index <> 0) Or index < 0.
        ' With an open service-order DAV and index 2, nothing changes. With index -1, the index is
        ' reset to 0 in every case.
        If Cd_DAV_OS = 0 And cmb_FormaPagamento.SelectedIndex <> 0 Or cmb_FormaPagamento.SelectedIndex < 0 Then
            cmb_FormaPagamento.SelectedIndex = 0
        End If

    End Sub

    Private Sub Fechar_Caixa()

        Try

            ' The tag is set before the call that shows the shared cash-movement form.
            frm_Sangria_Suprimento.Tag = "FECHAMENTO"
            Centra_Pesquisa_Sem_Maximizar(frm_Sangria_Suprimento)

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Formata_Campos()

        Try
            st_Status.Text = "Aguarde... Formatando Campos."

            ' Non-numeric text is replaced with a default (quantity 1, amounts 0) so the CDbl
            ' calls below get a number. For example, a blank quantity becomes 1 before decimal
            ' formatting.
            If Not IsNumeric(txt_NrQuantidade.Text) Then txt_NrQuantidade.Text = 1
            If Not IsNumeric(txt_VlUnitario.Text) Then txt_VlUnitario.Text = 0
            If Not IsNumeric(lbl_VlSubTotal_Produto.Text) Then lbl_VlSubTotal_Produto.Text = 0
            If Not IsNumeric(lbl_VlSubTotal_Venda.Text) Then lbl_VlSubTotal_Venda.Text = 0
            If Not IsNumeric(txt_VlPagar.Text) Then txt_VlPagar.Text = 0
            If Not IsNumeric(lbl_VlTotal_Venda.Text) Then lbl_VlTotal_Venda.Text = 0

            ' Quantity and unit price use the configured decimal counts. The totals use a fixed
            ' two decimals.
            txt_NrQuantidade.Text = FormatarCasasDecimais(txt_NrQuantidade.Text, Variaveis.NumeroCasasDecimaisQuantidade)
            txt_VlUnitario.Text = FormatarCasasDecimais(txt_VlUnitario.Text, Variaveis.NumeroCasasDecimaisValorUnitario)
            ' Format$ follows the current culture. For example, 1234.5 shows as "1.234,50" under a
            ' Portuguese (Brazil) culture and "1,234.50" under an English one.
            lbl_VlSubTotal_Produto.Text = Format$(CDbl(lbl_VlSubTotal_Produto.Text), "#,##0.00")
            lbl_VlSubTotal_Venda.Text = Format$(CDbl(lbl_VlSubTotal_Venda.Text), "#,##0.00")
            txt_VlPagar.Text = Format$(CDbl(txt_VlPagar.Text), "#,##0.00")
            lbl_VlTotal_Venda.Text = Format$(CDbl(lbl_VlTotal_Venda.Text), "#,##0.00")

            st_Status.Text = "Pronto."
            HabilitarCamposTotais()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class
