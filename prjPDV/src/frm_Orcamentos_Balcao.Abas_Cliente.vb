' Loads the customer-related tabs of the counter quotation form and rebuilds a per-user temporary
' stock table for the open quotation. Most loaders follow the same path: they return silently
' unless the customer code is numeric and tab_Principal is visible, then build a SQL string, fill
' a new DataSet through Set_Data_Pesquisa, and bind one grid through a BindingSource. Progress is
' shown in frm_Principal's status label. tab_Principal_Click picks the loader from the selected
' tab's caption. The quotation list drives the item grid through Pesquisar_Orcamentos_Itens, and
' every routine sends failures to Trata_Erros instead of rethrowing.
Imports System.Data.SqlClient
Imports nMivorio.Tools.Utils
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "Variaveis Publicas"

#End Region

#Region "Rotinas Internas"

    ''' <summary>
    ''' Rebuilds this user's rows in TMP_ORCAMENTOS_ESTOQUE for the quotation whose code is in
    ''' lbl_Cod. It writes one row per quotation item, holding available stock at the current branch
    ''' and at the head-office branch, plus default-warehouse stock for each. Nothing is returned.
    ''' If a lookup fails partway through the loop, the rows already written stay in the table.
    ''' </summary>
    Private Sub Carregar_Estoque_Orcamento_TMP()
        Dim rs As ADODB.Recordset = Nothing
        Dim i_rs_Empresa As ADODB.Recordset = Nothing
        Try

            ' DoEvents lets the status label repaint before the blocking delete and lookups run.
            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            Dim cn_Banco As ADODB.Connection,
                Sql As String

            cn_Banco = CnBanco
            ' The delete is limited to Codigo_Usuario, so other users' rows are kept. It runs
            ' before the loop so that running the routine again does not duplicate rows.
            Sql = "DELETE FROM DBO.TMP_ORCAMENTOS_ESTOQUE WHERE CD_USUARIO = " & Codigo_Usuario
            cn_Banco.Execute(Sql)

            rs = New ADODB.Recordset
            i_rs_Empresa = New ADODB.Recordset
            With i_rs_Empresa
                .ActiveConnection = CnBanco
                ' A cursor location of 3 is the ADO client-side cursor. With it, RecordCount is
                ' filled in, which the item loop's guard relies on.
                .CursorLocation = 3
            End With

            Dim ii_Quantidade_Filial As Integer = 0
            Dim ii_Quantidade_Matriz As Integer = 0
            Dim ii_Filial_Matriz As Integer = 0
            ' These are strings set from the integer 0, so they start as "0" through implicit
            ' conversion.
            Dim is_Cod_Matriz As String = 0
            Dim is_Cod_Filial As String = 0
            Dim ii_Almoxarifado_Filial As Integer = 0
            Dim ii_Almoxarifado_Matriz As Integer = 0

            With rs
                .ActiveConnection = CnBanco
                .CursorLocation = 3
            End With

            ' The quotation code is taken straight from lbl_Cod.Text. A blank label makes the
            ' query fail, and the error goes to the Catch block.
            Sql = "SELECT CD_ORCAMENTO, CD_ITEM, CD_MATERIAL, CD_USUARIO, NR_QUANTIDADE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ")"
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs, Sql)
            Sql = String.Empty

            With rs
                ' A quotation with no items skips the loop, which leaves this user's temporary
                ' rows empty after the delete.
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ' On every pass, the head-office branch is found again as the company branch
                    ' whose CNPJ contains "0001-". Its available stock for the item is read
                    ' alongside the current branch's stock.
                    While Not .EOF

                        'Buscar Quantidade Filial
                        ii_Quantidade_Filial = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_ESTOQUE_DISPONIVEL", "SEL_MATERIAIS_ESTOQUE", "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

                        'Buscar Codigo Matriz
                        ii_Filial_Matriz = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_FILIAL",
"SEL_EMPRESAS_FILIAIS",
"CD_EMPRESA = " & Codigo_Empresa & " AND " &
"NR_CPFCNPJ LIKE '%0001-%' ", "", "", False)

                        ' This read uses the head-office branch code found just above, so it
                        ' depends on that lookup running first.
                        ii_Quantidade_Matriz = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_ESTOQUE_DISPONIVEL", "SEL_MATERIAIS_ESTOQUE", "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND CD_FILIAL = " & ii_Filial_Matriz, "", "", False)

                        ' Here is_Cod_Matriz receives the default warehouse of the current branch
                        ' and is_Cod_Filial that of the head office. They feed
                        ' ii_Almoxarifado_Filial and ii_Almoxarifado_Matriz in that order,
                        ' matching the columns written below.
                        is_Cod_Matriz = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_ALMOXARIFADO_PADRAO", "SEL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial, "", "", False)
                        is_Cod_Filial = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_ALMOXARIFADO_PADRAO", "SEL_EMPRESAS_FILIAIS", "CD_FILIAL = " & ii_Filial_Matriz, "", "", False)

                        ' A blank warehouse code skips the per-warehouse stock query, because the
                        ' code would otherwise be concatenated into an incomplete filter.
                        If Trim(is_Cod_Matriz) <> "" Then
                            ii_Almoxarifado_Filial = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_ESTOQUE", "SEL_MATERIAIS_ESTOQUE_ALMOXARIFADO", "CD_ALMOXARIFADO = " & is_Cod_Matriz & " AND " & "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value, "", "", False)
                        Else
                            is_Cod_Matriz = 0
                        End If

                        If Trim(is_Cod_Filial) <> "" Then
                            ii_Almoxarifado_Matriz = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_ESTOQUE", "SEL_MATERIAIS_ESTOQUE_ALMOXARIFADO", "CD_ALMOXARIFADO = " & is_Cod_Filial & " AND " & "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value, "", "", False)
                        Else
                            is_Cod_Filial = 0
                        End If

                        ' The recordset is closed before reopening because ADO raises an error
                        ' when Open is called on a recordset that is already open.
                        With i_rs_Empresa
                            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                            ' Filtering on CD_ORCAMENTO = 0 loads only rows with code zero. The
                            ' recordset serves just as an updatable template for AddNew with the
                            ' temporary table's columns.
                            Sql = "SELECT * FROM DBO.TMP_ORCAMENTOS_ESTOQUE WHERE (CD_ORCAMENTO = 0)"
                            ' A dynamic cursor with pessimistic locking gives an updatable
                            ' recordset. That is needed for AddNew and Update.
                            .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            Sql = String.Empty

                            ' Each AddNew/Update pair inserts one row. It copies the item's
                            ' quotation, material, item and quantity from rs, together with the
                            ' stock figures gathered in this pass.
                            .AddNew()
                            .Fields("CD_USUARIO").Value = Codigo_Usuario
                            .Fields("CD_EMPRESA").Value = Codigo_Empresa
                            .Fields("CD_FILIAL").Value = Codigo_Filial
                            .Fields("CD_FILIAL_MATRIZ").Value = ii_Filial_Matriz
                            .Fields("CD_ORCAMENTO").Value = rs.Fields("CD_ORCAMENTO").Value
                            .Fields("CD_MATERIAL").Value = rs.Fields("CD_MATERIAL").Value
                            .Fields("CD_ITEM").Value = rs.Fields("CD_ITEM").Value
                            .Fields("NR_QUANTIDADE").Value = rs.Fields("NR_QUANTIDADE").Value
                            .Fields("NR_QUANTIDADE_FILIAL").Value = ii_Quantidade_Filial
                            .Fields("NR_QUANTIDADE_MATRIZ").Value = ii_Quantidade_Matriz
                            .Fields("NR_ESTOQUE_ALMOXARIFADO_FILIAL").Value = ii_Almoxarifado_Filial
                            .Fields("NR_ESTOQUE_ALMOXARIFADO_MATRIZ").Value = ii_Almoxarifado_Matriz
                            .Update()

                        End With

                        ' Yields to the UI once per item so the form stays responsive during long
                        ' quotations.
                        Application.DoEvents()
                        .MoveNext()
                    End While
                End If
            End With

            i_rs_Empresa.Close()
            i_rs_Empresa = Nothing
            rs.Close()
            rs = Nothing

        Catch ex As Exception
            ' A recordset is closed here only when no edit is pending, because ADO raises an error
            ' on Close while an AddNew has not been updated or cancelled.
            If i_rs_Empresa IsNot Nothing AndAlso i_rs_Empresa.State = ADODB.ObjectStateEnum.adStateOpen AndAlso i_rs_Empresa.EditMode = ADODB.EditModeEnum.adEditNone Then i_rs_Empresa.Close()
            If rs IsNot Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the last-quotations grid with the customer's quoted materials, dates, quantities and
    ''' unit prices, newest emission date first.
    ''' </summary>
    Private Sub Carrega_Grid_Ultimos_Orcamentos(ByVal Cod_Cliente As String)
        Try

            ' A blank or non-numeric code returns without touching the grid, so it keeps whatever
            ' it showed before.
            If Not IsNumeric(Cod_Cliente) Then
                Exit Sub
            End If

            ' While the tabs are hidden nothing is queried. tab_Principal_VisibleChanged reruns
            ' the tab click logic once they are shown.
            If Not tab_Principal.Visible Then
                Exit Sub
            End If

            Dim ds As New DataSet,
                sSQL As String,
                Bind_DataSource As New BindingSource

            sSQL = "SELECT DS_MATERIAL, " &
                          "DT_EMISSAO, " &
                          "NR_QUANTIDADE, " &
                          "VL_UNITARIO " &
                   "FROM DBO.SEL_ORCAMENTOS_ULTIMOS_ORCAMENTOS " &
                   "WHERE (CD_ENTIDADE = " & Cod_Cliente & ") " &
                   "ORDER BY DT_EMISSAO DESC"

            CType(frm_Principal, frm_Principal).st_Status.Text = "Aguarde... Pesquisando Últimos Orçamentos."
            Application.DoEvents()
            Loading_Inicia()

            ' The table name passed here must match the name read back from ds.Tables just below.
            Set_Data_Pesquisa(sSQL, ds, "SEL_ORCAMENTOS_ULTIMOS_ORCAMENTOS", 0)

            With Bind_DataSource
                .DataSource = ds
                .DataMember = ds.Tables("SEL_ORCAMENTOS_ULTIMOS_ORCAMENTOS").TableName
            End With

            dgv_Ultimos_Orcamentos.DataSource = Bind_DataSource

            If dgv_Ultimos_Orcamentos.RowCount = 0 Then
                CType(frm_Principal, frm_Principal).st_Status.Text = "Nenhum Registro Localizado."
            Else
                ' Selecting the first row highlights the most recent quotation, because the query
                ' orders by emission date descending.
                dgv_Ultimos_Orcamentos.Rows(0).Selected = True
            End If

            Loading_Fim()
            sSQL = String.Empty
            CType(frm_Principal, frm_Principal).st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lists every quotation of the customer typed in txt_Cliente, newest first. It then either
    ''' focuses that grid or, when none is found, refreshes the item grid.
    ''' </summary>
    Private Sub Pesquisar_Orcamentos_Clientes()
        Try

            If Not tab_Principal.Visible Then
                Exit Sub
            End If

            If Not IsNumeric(txt_Cliente.Text) Then
                Exit Sub
            End If

            Dim sWHERE As String = "",
                ds As New DataSet,
                sSQL As String,
                Bind_DataSource As New BindingSource

            ' Requiring CD_ORCAMENTO > 0 leaves out rows whose quotation code is zero or negative.
            sWHERE = "(CD_ORCAMENTO > 0) AND (CD_ENTIDADE = " & txt_Cliente.Text & ")"

            sSQL = "SELECT CD_ORCAMENTO, " &
                   "CD_FILIAL, " &
                   "CD_STATUS, " &
                   "DS_STATUS, " &
                   "DT_EMISSAO, " &
                   "DS_CLASSIFICACAO, " &
                   "CD_ENTIDADE, " &
                   "DS_ENTIDADE, " &
                   "VL_TOTAL " &
                   "FROM DBO.SEL_ORCAMENTOS " &
                   "WHERE (" & sWHERE & ") " &
                   "ORDER BY DT_EMISSAO DESC"

            CType(frm_Principal, frm_Principal).st_Status.Text = "Aguarde... Pesquisando Dados."
            Loading_Inicia()

            Set_Data_Pesquisa(sSQL, ds, "SEL_ORCAMENTOS", 0)

            With Bind_DataSource
                .DataSource = ds
                .DataMember = ds.Tables("SEL_ORCAMENTOS").TableName
            End With

            dgv_Orcamentos_Clientes.DataSource = Bind_DataSource

            If dgv_Orcamentos_Clientes.RowCount > 0 Then
                dgv_Orcamentos_Clientes.Focus()
            Else
                ' With no quotations, the item loader sees an empty grid and clears
                ' dgv_Pedidos_Itens, so items from the previous customer are not left on screen.
                Pesquisar_Orcamentos_Itens()
            End If

            Loading_Fim()
            sWHERE = String.Empty
            sSQL = String.Empty
            CType(frm_Principal, frm_Principal).st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Clicking the quotation grid reloads the items of its current row, but only when the grid has
    ''' rows.
    ''' </summary>
    Private Sub dgv_Pedidos_Click(sender As Object, e As EventArgs) Handles dgv_Orcamentos_Clientes.Click
        If dgv_Orcamentos_Clientes.RowCount > 0 Then
            Pesquisar_Orcamentos_Itens()
        End If
    End Sub

    ''' <summary>
    ''' Shows the items of the quotation in the current row of dgv_Orcamentos_Clientes, ordered by
    ''' item number.
    ''' </summary>
    Private Sub Pesquisar_Orcamentos_Itens()
        Try

            ' The empty-grid check comes before the visibility check, so the item grid is cleared
            ' even while the tabs are hidden.
            If dgv_Orcamentos_Clientes.RowCount <= 0 Then
                dgv_Pedidos_Itens.DataSource = Nothing
                Exit Sub
            End If

            If Not tab_Principal.Visible Then
                Exit Sub
            End If

            Dim sWHERE As String,
                ds As New DataSet,
                sSQL As String,
                Bind_DataSource As New BindingSource

            ' CurrentRow must be set. The value of its CD_ORCAMENTO cell becomes the filter.
            sWHERE = "(CD_ORCAMENTO = " & dgv_Orcamentos_Clientes.CurrentRow.Cells("CD_ORCAMENTO").Value & ")"

            sSQL = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (" & sWHERE & ") ORDER BY CD_ITEM"

            CType(frm_Principal, frm_Principal).st_Status.Text = "Aguarde... Pesquisando Itens."
            Loading_Inicia()

            Set_Data_Pesquisa(sSQL, ds, "TBL_ORCAMENTOS_ITENS", 0)

            With Bind_DataSource
                .DataSource = ds
                .DataMember = ds.Tables("TBL_ORCAMENTOS_ITENS").TableName
            End With

            dgv_Pedidos_Itens.DataSource = Bind_DataSource

            Loading_Fim()
            sWHERE = String.Empty
            sSQL = String.Empty
            CType(frm_Principal, frm_Principal).st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the credit-limit history grid for the customer in the order the history was recorded.
    ''' It shows the login that changed the limit and the new and previous values.
    ''' </summary>
    Private Sub Carrega_Grid_Limite_Credito(ByVal Cod_Cliente As String)
        Try

            If Not IsNumeric(Cod_Cliente) Then
                Exit Sub
            End If

            If Not tab_Principal.Visible Then
                Exit Sub
            End If

            Dim ds As New DataSet,
                sSQL As String,
                Bind_DataSource As New BindingSource

            sSQL = "SELECT DT_CADASTRO, " &
                          "DS_LOGIN, " &
                          "VL_LIMITE_ATUAL, " &
                          "VL_LIMITE_ANTERIOR " &
                   "FROM DBO.SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO " &
                   "WHERE (CD_ENTIDADE = " & Cod_Cliente & ") " &
                   "ORDER BY CD_HISTORICO"

            CType(frm_Principal, frm_Principal).st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()
            Loading_Inicia()

            Set_Data_Pesquisa(sSQL, ds, "SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO", 0)

            With Bind_DataSource
                .DataSource = ds
                .DataMember = ds.Tables("SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO").TableName
            End With

            dgv_Historico_Alteracoes.DataSource = Bind_DataSource

            If dgv_Historico_Alteracoes.RowCount = 0 Then
                CType(frm_Principal, frm_Principal).st_Status.Text = "Nenhum Registro Localizado."
            Else
                dgv_Historico_Alteracoes.Rows(0).Selected = True
            End If

            Loading_Fim()
            sSQL = String.Empty
            CType(frm_Principal, frm_Principal).st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub



    ''' <summary>
    ''' Lists the customer's receivable titles with an open balance for the current company and
    ''' branch. It is public, and like the other loaders it does nothing unless the code is numeric
    ''' and the tabs are visible.
    ''' </summary>
    Public Sub Contas_AReceber(ByVal Cod_Cliente As String)
        Try
            If Not IsNumeric(Cod_Cliente) Then
                Exit Sub
            End If

            If Not tab_Principal.Visible Then
                Exit Sub
            End If

            CType(frm_Principal, frm_Principal).st_Status.Text = "Aguarde... Pesquisando Contas a Receber."
            Application.DoEvents()

            ' While any control on the form still carries an ErrorProvider message, the user is
            ' warned, focus moves to the faulty field, and no query runs.
            If Verifica_ErrorProvider(Me, CType(frm_Principal, frm_Principal).ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(CType(frm_Principal, frm_Principal).ErrorProvider, Me)
                Exit Sub
            End If

            Dim ds As New DataSet,
                sSQL As String,
                sWHERE As String,
                bind As New BindingSource

            sWHERE = "(CD_LANCAMENTO > 0)"
            ' The server date from Busca_DataHora_Servidor(1) is formatted as yyyy-MM-dd and
            ' converted with SQL Server style 102. That keeps the comparison independent of the
            ' client's regional date format.
            sWHERE = sWHERE & " AND " &
                     "(DT_VENCIMENTO <= CONVERT(DATETIME, '" & Microsoft.VisualBasic.Format(Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102) OR " &
                     "DT_VENCIMENTO >= CONVERT(DATETIME, '" & Microsoft.VisualBasic.Format(Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102)) AND " &
                        "VL_SALDO > 0"
            ' Company, branch and customer filters are appended as plain concatenations, so each
            ' value must be numeric text for the query to parse.
            sWHERE = sWHERE & " AND (CD_EMPRESA = " & Codigo_Empresa & ")"
            sWHERE = sWHERE & " AND (CD_FILIAL = " & Codigo_Filial & ")"
            sWHERE = sWHERE & " AND (CD_CLIENTE = " & Cod_Cliente & ")"

            Dim i_rs_Lancamento As New ADODB.Recordset

            Loading_Inicia()
            ds.Clear()
            Set_Data_Pesquisa("SELECT CD_LANCAMENTO, " &
                                     "DT_EMISSAO, " &
                                     "NR_DOCUMENTO, " &
                                     "NR_PARCELA, " &
                                     "DT_VENCIMENTO, " &
                                     "VL_PARCELA, " &
                                     "VL_SALDO, " &
                                     "CD_NOTA_FATURAMENTO " &
                             "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA " &
                             "WHERE (" & sWHERE & ")", ds, "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", 0)

            'Carrega Grid
            With bind
                .DataSource = ds
                .DataMember = ds.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA").TableName
            End With

            dgv_Contas_AReceber.DataSource = bind
            Loading_Fim()
            ' Formata_Campos runs after binding so the form's numeric fields are reformatted once
            ' the new data is shown.
            Formata_Campos()
            sSQL = String.Empty
            CType(frm_Principal, frm_Principal).st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Fills the last-invoices grid with sales of the given product to the customer in txt_Cliente.
    ''' Both codes must be numeric, and the grid does not change otherwise.
    ''' </summary>
    Private Sub Carrega_Grid_Ultima_Venda(ByVal Cod_Produto As String)
        Try
            If Not IsNumeric(Cod_Produto) OrElse Not IsNumeric(txt_Cliente.Text) Then
                Exit Sub
            End If

            If Not tab_Principal.Visible Then
                Exit Sub
            End If

            Dim sWHERE As String = "",
                ds As New DataSet,
                sSQL As String,
                Bind_DataSource As New BindingSource

            ' Although named sWHERE, this variable holds the whole query. A positive
            ' Nr_Registro_Ultimas_Vendas caps the rows with TOP; for example, 5 gives "SELECT TOP
            ' 5 * ...". Zero or less returns every matching row.
            If Nr_Registro_Ultimas_Vendas <= 0 Then
                sWHERE = "SELECT * FROM DBO.SEL_NOTAS_FATURAMENTO_ULTIMAS_VENDAS WHERE (CD_MATERIAL = " & Cod_Produto & ") AND (CD_ENTIDADE = " & txt_Cliente.Text & ") ORDER BY DS_ENTIDADE"
            Else
                sWHERE = "SELECT TOP " & Nr_Registro_Ultimas_Vendas & " * FROM DBO.SEL_NOTAS_FATURAMENTO_ULTIMAS_VENDAS WHERE (CD_MATERIAL = " & Cod_Produto & ") AND (CD_ENTIDADE = " & txt_Cliente.Text & ") ORDER BY DS_ENTIDADE"
            End If

            CType(frm_Principal, frm_Principal).st_Status.Text = "Aguarde... Pesquisando Última Compra."
            Application.DoEvents()

            Set_Data_Pesquisa(sWHERE, ds, "SEL_NOTAS_FATURAMENTO_ULTIMAS_VENDAS", 0)

            With Bind_DataSource
                .DataSource = ds
                .DataMember = ds.Tables("SEL_NOTAS_FATURAMENTO_ULTIMAS_VENDAS").TableName
            End With

            dgv_UltimaVenda.DataSource = Bind_DataSource

            If dgv_UltimaVenda.RowCount = 0 Then
                CType(frm_Principal, frm_Principal).st_Status.Text = "Nenhum Registro Localizado."
            Else
                dgv_UltimaVenda.Rows(0).Selected = True
            End If

            sWHERE = String.Empty
            CType(frm_Principal, frm_Principal).st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses what to load by comparing the selected tab's caption text. Renaming a caption stops
    ''' its loader from running, and any other caption falls into the empty Case Else.
    ''' </summary>
    Private Sub tab_Principal_Click(sender As Object, e As EventArgs) Handles tab_Principal.Click
        Try
            Select Case tab_Principal.SelectedTab.Text
                Case "Últimos Orçamentos"
                    Carrega_Grid_Ultimos_Orcamentos(txt_Cliente.Text)
                Case "Últimos Orç. do Cliente"
                    Pesquisar_Orcamentos_Clientes()
                Case "Últimas NF"
                    Carrega_Grid_Ultima_Venda(txt_Produto.Text)
                Case "Observações"
                    ' Comments and notes are read from TBL_ENTIDADES only for a numeric customer
                    ' code. Otherwise both boxes are cleared so text from a previous customer is
                    ' not shown.
                    If IsNumeric(txt_Cliente.Text) Then
                        ed_Comentarios.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_COMENTARIO", "TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Cliente.Text, "", "", False)
                        ed_OBSCliente.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_OBS", "TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Cliente.Text, "", "", False)
                    Else
                        ed_Comentarios.Text = ""
                        ed_OBSCliente.Text = ""
                    End If
                Case "Contas Receber"
                    Contas_AReceber(txt_Cliente.Text)
                Case "Limite Crédito"
                    Carrega_Grid_Limite_Credito(txt_Cliente.Text)
                    If IsNumeric(txt_Cliente.Text) Then
                        ' The configured limit comes from SEL_ENTIDADES. The balance below is
                        ' computed separately from the credit-analysis tables.
                        ed_VlLimite_Credito.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "VL_LIMITE", "SEL_ENTIDADES", "CD_ENTIDADE = " & txt_Cliente.Text, "", "", False)

                        Dim Rs As New ADODB.Recordset,
                            sSQL As String = ""

                        With Rs
                            .ActiveConnection = CnBanco
                            .CursorLocation = 3
                        End With

                        ' The balance is credits minus debits plus the analysed limit. For
                        ' example, a limit of 1000 with credits of 200 and debits of 500 gives
                        ' 700. The LEFT JOIN with ISNULL keeps a customer with no movements at
                        ' their plain limit.
                        sSQL = "SELECT dbo.TBL_ANALISE_CREDITO.CD_ENTIDADE, " &
                                     "ISNULL(SUM(dbo.TBL_ENTIDADES_LIMITE_CREDITO.VL_CREDITO), 0) AS VL_CREDITO, " &
                                     "ISNULL(SUM(dbo.TBL_ENTIDADES_LIMITE_CREDITO.VL_DEBITO), 0) AS VL_DEBITO, " &
                                     "ISNULL(SUM(dbo.TBL_ENTIDADES_LIMITE_CREDITO.VL_CREDITO), 0) - " &
                                         "ISNULL(SUM(dbo.TBL_ENTIDADES_LIMITE_CREDITO.VL_DEBITO), 0) + " &
                                         "dbo.TBL_ANALISE_CREDITO.VL_LIMITE AS VL_SALDO, " &
                                         "dbo.TBL_ANALISE_CREDITO.VL_LIMITE " &
                               "FROM dbo.TBL_ANALISE_CREDITO LEFT OUTER JOIN dbo.TBL_ENTIDADES_LIMITE_CREDITO ON " &
                                         "dbo.TBL_ANALISE_CREDITO.CD_ENTIDADE = dbo.TBL_ENTIDADES_LIMITE_CREDITO.CD_ENTIDADE " &
                               "GROUP BY dbo.TBL_ANALISE_CREDITO.CD_ENTIDADE, dbo.TBL_ANALISE_CREDITO.VL_LIMITE " &
                               "HAVING (dbo.TBL_ANALISE_CREDITO.CD_ENTIDADE = " & txt_Cliente.Text & ")"

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rs, sSQL)
                        sSQL = String.Empty

                        With Rs
                            If .RecordCount > 0 Then
                                ed_VlSaldo_Limite_Credito.Text = .Fields("VL_SALDO").Value
                            Else
                                ' Zero is written with a comma decimal, matching the number format
                                ' the other limit fields show.
                                ed_VlSaldo_Limite_Credito.Text = "0,00"
                            End If

                            .Close()
                        End With

                        Rs = Nothing
                    Else
                        ' A non-numeric customer code resets both limit fields to zero instead of
                        ' leaving another customer's values.
                        ed_VlLimite_Credito.Text = "0,00"
                        ed_VlSaldo_Limite_Credito.Text = "0,00"
                    End If
                Case Else

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
