' Fills the side tabs of frm_Orcamentos_Itens on demand and checks the department and
' sub-department codes typed on the form. A click on tab_Principal picks a loader from the
' selected tab's caption. Each loader builds one SQL string from the customer code in ed_Cliente
' or the product code in txt_Produto, fills a DataSet through Set_Data_Pesquisa, and binds it to a
' grid through a BindingSource, posting status messages around the query. Each department field
' uses the same handler set: a digit filter on keys, a search key that opens a lookup form, and a
' Validating handler that reads the code's description and sets or clears an ErrorProvider
' message.
Imports ADODB
Imports System.Reflection
Imports System.Windows.Forms

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the rows of TBL_ORCAMENTOS_ITENS that belong to the current row of
    ''' dgv_Orcamentos_Clientes into dgv_Pedidos_Itens. It returns without a query when that grid is
    ''' empty or tab_Principal is hidden, so the items grid keeps what it showed before.
    ''' </summary>
    Private Sub Pesquisar_Orcamentos_Itens()

        Try

            If dgv_Orcamentos_Clientes.RowCount <= 0 Then Exit Sub
            If tab_Principal.Visible = False Then Exit Sub

            Dim Filtro As String
            Dim TbPesq As New DataSet
            Dim BsPesq As New BindingSource
            Dim Campos_Pesquisa As String

            ' The cell value goes into the SQL as a bare number: a CD_ORCAMENTO of 57 gives
            ' "(CD_ORCAMENTO = 57)". An empty cell leaves "(CD_ORCAMENTO = )", the query fails,
            ' and the Catch reports the error.
            Filtro = "(CD_ORCAMENTO = " & dgv_Orcamentos_Clientes.CurrentRow.Cells("CD_ORCAMENTO").Value & ")"

            Campos_Pesquisa = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL " & _
                              "FROM DBO.TBL_ORCAMENTOS_ITENS " & _
                              "WHERE (" & Filtro & ") ORDER BY CD_ITEM"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens."

            Loading_Inicia()

            ' Set_Data_Pesquisa fills TbPesq under the table name passed here. The DataMember
            ' lookup below must use exactly that name.
            Set_Data_Pesquisa(Campos_Pesquisa, TbPesq, "TBL_ORCAMENTOS_ITENS", 0)

            BsPesq.DataSource = TbPesq
            ' DataSet.Tables(name) returns Nothing when no table has that name. .TableName then
            ' throws, and the Catch handles it, so the grid is never bound.
            BsPesq.DataMember = TbPesq.Tables("TBL_ORCAMENTOS_ITENS").TableName

            dgv_Pedidos_Itens.DataSource = BsPesq

            Loading_Fim()

            Filtro = String.Empty
            Campos_Pesquisa = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the credit-limit change history of one entity in dgv_Historico_Alteracoes, oldest
    ''' change first by CD_HISTORICO. A code that IsNumeric rejects, such as "" or "12a", returns
    ''' quietly and leaves the earlier history on screen.
    ''' </summary>
    Private Sub Carrega_Grid_Limite_Credito(ByVal Cod_Cliente As String)

        Try

            If IsNumeric(Cod_Cliente) = False Then Exit Sub
            If tab_Principal.Visible = False Then Exit Sub

            Dim TbPesq As New DataSet
            Dim BsPesq As New BindingSource
            Dim Campos_Pesquisa As String

            Campos_Pesquisa = "SELECT DT_CADASTRO, DS_LOGIN, VL_LIMITE_ATUAL, VL_LIMITE_ANTERIOR " & _
                              "FROM DBO.SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO " & _
                              "WHERE (CD_ENTIDADE = " & Cod_Cliente & ")" & _
                              " ORDER BY CD_HISTORICO"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens."
            ' DoEvents lets the status bar repaint with the waiting message before the query
            ' blocks the UI thread.
            Application.DoEvents()

            Loading_Inicia()

            Set_Data_Pesquisa(Campos_Pesquisa, TbPesq, "SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO", 0)

            BsPesq.DataSource = TbPesq
            BsPesq.DataMember = TbPesq.Tables("SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO").TableName

            dgv_Historico_Alteracoes.DataSource = BsPesq

            If dgv_Historico_Alteracoes.RowCount = 0 Then
                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."

            Else
                ' Selecting row 0 gives the freshly bound grid a visible highlighted row.
                dgv_Historico_Alteracoes.Rows(0).Selected = True
            End If

            Loading_Fim()

            Campos_Pesquisa = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the customer's receivable instalments into dgv_Contas_AReceber, limited to the current
    ''' company and branch. Before any query it checks the form for pending ErrorProvider messages.
    ''' If there are any, it warns, moves focus to the first faulty field through Seta_Foco_Erro,
    ''' and stops.
    ''' </summary>
    Sub Contas_AReceber(ByVal Cod_Cliente As String)

        Try

            If IsNumeric(Cod_Cliente) = False Then Exit Sub
            If tab_Principal.Visible = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Contas a Receber."
            Application.DoEvents()

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            Dim Filtro As String
            Dim rsTitulos As ADODB.Recordset
            Dim Tb_Pesq As New DataSet
            Dim Bs_Pesq As New BindingSource

            Filtro = "(CD_LANCAMENTO > 0)"
            ' The two date tests are joined by OR, so together they accept any DT_VENCIMENTO that
            ' is not NULL. The real narrowing comes from VL_SALDO > 0 and the codes appended
            ' below. The server date comes from Busca_DataHora_Servidor and is formatted as
            ' yyyy-MM-dd for CONVERT.
            Filtro = Filtro & " AND (DT_VENCIMENTO <= CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102) OR DT_VENCIMENTO >= CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102)) AND VL_SALDO > 0"

            ' Codigo_Empresa and Codigo_Filial come from outside this form. With 1 and 3 the
            ' filter gains " AND (CD_EMPRESA = 1) AND (CD_FILIAL = 3)".
            Filtro = Filtro & " AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ")"
            Filtro = Filtro & " AND (CD_FILIAL = " & CStr(Codigo_Filial) & ")"

            Filtro = Filtro & " AND (CD_CLIENTE = " & Cod_Cliente & ")"

            rsTitulos = New ADODB.Recordset

            Loading_Inicia()

            Tb_Pesq.Clear()

            Set_Data_Pesquisa("SELECT " & _
                                "CD_LANCAMENTO, " & _
                                "DT_EMISSAO, " & _
                                "NR_DOCUMENTO, " & _
                                "NR_PARCELA, " & _
                                "DT_VENCIMENTO, " & _
                                "VL_PARCELA, " & _
                                "VL_SALDO, " & _
                                "CD_NOTA_FATURAMENTO " & _
                              "FROM " & _
                                "DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA " & _
                              "WHERE (" & Filtro & ")", Tb_Pesq, _
                              "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", 0)

            Bs_Pesq.DataSource = Tb_Pesq
            Bs_Pesq.DataMember = Tb_Pesq.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA").TableName

            Me.dgv_Contas_AReceber.DataSource = Bs_Pesq

            Loading_Fim()

            ' Formata_Campos runs only after the new BindingSource is attached, so it sees the
            ' columns from this query.
            Formata_Campos()

            Filtro = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Lists past invoice lines from SEL_NOTAS_FATURAMENTO_ULTIMAS_VENDAS for the customer in
    ''' ed_Cliente and the given product, newest DT_EMISSAO first. Both codes must pass IsNumeric.
    ''' Status text goes to this form's own st_Status, not to frm_Principal's.
    ''' </summary>
    Private Sub Carrega_Grid_Ultima_Venda(ByVal Cod_Produto As String)

        Try

            If IsNumeric(Cod_Produto) = False Then Exit Sub
            If tab_Principal.Visible = False Then Exit Sub
            If IsNumeric(ed_Cliente.Text) = False Then Exit Sub

            Dim SQL As String = ""
            Dim Tb_Pesq As New DataSet
            Dim Bs_Pesq As New BindingSource
            Dim Filtro As String = String.Empty

            Filtro = " (CD_ENTIDADE = " & ed_Cliente.Text & ")"

            If IsNumeric(Cod_Produto) Then
                Filtro = Filtro & " AND (CD_MATERIAL = " & Cod_Produto & ")"
            End If

            ' Nr_Registro_Ultimas_Vendas caps the row count. A value of 5 builds "SELECT TOP 5 *
            ' ...". Zero or a negative value drops TOP and returns every matching row.
            If Nr_Registro_Ultimas_Vendas <= 0 Then
                SQL = "SELECT * FROM DBO.SEL_NOTAS_FATURAMENTO_ULTIMAS_VENDAS WHERE " & Filtro & " ORDER BY DT_EMISSAO DESC"
            Else
                SQL = "SELECT TOP " & Nr_Registro_Ultimas_Vendas & " * FROM DBO.SEL_NOTAS_FATURAMENTO_ULTIMAS_VENDAS WHERE " & Filtro & " ORDER BY DT_EMISSAO DESC"
            End If

            st_Status.Text = "Aguarde... Pesquisando Última Compra."
            Application.DoEvents()

            Set_Data_Pesquisa(SQL, Tb_Pesq, "SEL_NOTAS_FATURAMENTO_ULTIMAS_VENDAS", 0)

            Bs_Pesq.DataSource = Tb_Pesq
            Bs_Pesq.DataMember = Tb_Pesq.Tables("SEL_NOTAS_FATURAMENTO_ULTIMAS_VENDAS").TableName

            dgv_UltimaVenda.DataSource = Bs_Pesq

            If dgv_UltimaVenda.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                dgv_UltimaVenda.Rows(0).Selected = True
            End If

            SQL = String.Empty
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Lists rows from SEL_PESQUISA_HISTORICO_MATERIAIS_ORDEM_COMPRA for the product in the current
    ''' company and branch, leaving out rows whose CD_STATUS is 2. Despite its name, Filtro holds
    ''' the whole SELECT statement here.
    ''' </summary>
    Private Sub Carrega_Grid_Ordem_Compra(ByVal Cod_Produto As String)

        Try

            If IsNumeric(Cod_Produto) = False Then Exit Sub
            If tab_Principal.Visible = False Then Exit Sub

            Dim SQL As String = ""
            Dim Tb_Pesq As New DataSet
            Dim Bs_Pesq As New BindingSource
            Dim Filtro As String = String.Empty

            Filtro = "SELECT * FROM DBO.SEL_PESQUISA_HISTORICO_MATERIAIS_ORDEM_COMPRA " & _
               "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_MATERIAL = " & Cod_Produto & ") AND (CD_STATUS <> 2)"

            st_Status.Text = "Aguarde... Pesquisando Ordens de Compra."
            Application.DoEvents()

            Set_Data_Pesquisa(Filtro, Tb_Pesq, "SEL_PESQUISA_HISTORICO_MATERIAIS_ORDEM_COMPRA", 0)

            Bs_Pesq.DataSource = Tb_Pesq
            Bs_Pesq.DataMember = Tb_Pesq.Tables("SEL_PESQUISA_HISTORICO_MATERIAIS_ORDEM_COMPRA").TableName

            dgv_OrdemCompra.DataSource = Bs_Pesq

            If dgv_OrdemCompra.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                dgv_OrdemCompra.Rows(0).Selected = True
            End If

            SQL = String.Empty
            st_Status.Text = "Pronto"

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Dispatches on the caption text of the selected tab. Renaming a tab's caption makes its Case
    ''' stop matching, and a click on that tab then loads nothing. Tabs driven by the customer read
    ''' ed_Cliente; "Últimas NF" and "Ordens de Compra" read txt_Produto.
    ''' </summary>
    Private Sub tab_Principal_Click(sender As Object, e As EventArgs) Handles tab_Principal.Click

        Try

            Select Case tab_Principal.SelectedTab.Text

                Case "Últimos Orçamentos"
                    Carrega_Grid_Ultimos_Orcamentos(Me.ed_Cliente.Text)

                Case "Últimos Orç. do Cliente"
                    Call Pesquisar_Orcamentos_Clientes()

                Case "Últimas NF"
                    Carrega_Grid_Ultima_Venda(Me.txt_Produto.Text)

                Case "Observações"
                    If IsNumeric(ed_Cliente.Text) Then
                        ' Two separate Busca_Campo_Tabela calls read DS_COMENTARIO and DS_OBS from
                        ' the TBL_ENTIDADES row of the customer. A non-numeric customer code
                        ' blanks both boxes instead of querying.
                        ed_Comentarios.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_COMENTARIO", "TBL_ENTIDADES", "CD_ENTIDADE = " & ed_Cliente.Text, "", "", False)
                        Me.ed_OBSCliente.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_OBS", "TBL_ENTIDADES", "CD_ENTIDADE = " & ed_Cliente.Text, "", "", False)
                    Else
                        ed_Comentarios.Text = ""
                        Me.ed_OBSCliente.Text = ""
                    End If

                Case "Contas Receber"
                    Contas_AReceber(Me.ed_Cliente.Text)

                Case "Limite Crédito"
                    Carrega_Grid_Limite_Credito(Me.ed_Cliente.Text)

                    If IsNumeric(ed_Cliente.Text) Then

                        ' The limit box shows VL_LIMITE from SEL_ENTIDADES. The balance box below
                        ' gets its value from a separate aggregate query.
                        Me.ed_VlLimite_Credito.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "VL_LIMITE", "SEL_ENTIDADES", "CD_ENTIDADE = " & ed_Cliente.Text, "", "", False)

                        Dim rsValorLiberado As New ADODB.Recordset
                        Dim snSQL As String = ""

                        Try
                        With rsValorLiberado
                            .ActiveConnection = ConexaoBd.CnBanco
                            ' A client-side cursor makes ADO fill RecordCount. Server-side cursors
                            ' can report -1, and the RecordCount > 0 test below depends on the
                            ' real count.
                            .CursorLocation = CursorLocationEnum.adUseClient

                            ' The balance is SUM(VL_CREDITO) - SUM(VL_DEBITO) + VL_LIMITE for the
                            ' customer. With limit 1000, credits 200 and debits 500 it gives 700.
                            ' The LEFT JOIN together with ISNULL makes a customer with no movement
                            ' rows show the plain limit, 1000.
                            snSQL = "SELECT dbo.TBL_ANALISE_CREDITO.CD_ENTIDADE, ISNULL(SUM(dbo.TBL_ENTIDADES_LIMITE_CREDITO.VL_CREDITO), 0) AS VL_CREDITO, ISNULL(SUM(dbo.TBL_ENTIDADES_LIMITE_CREDITO.VL_DEBITO), 0) AS VL_DEBITO, ISNULL(SUM(dbo.TBL_ENTIDADES_LIMITE_CREDITO.VL_CREDITO), 0) - ISNULL(SUM(dbo.TBL_ENTIDADES_LIMITE_CREDITO.VL_DEBITO), 0) + dbo.TBL_ANALISE_CREDITO.VL_LIMITE AS VL_SALDO, dbo.TBL_ANALISE_CREDITO.VL_LIMITE FROM dbo.TBL_ANALISE_CREDITO LEFT OUTER JOIN dbo.TBL_ENTIDADES_LIMITE_CREDITO ON dbo.TBL_ANALISE_CREDITO.CD_ENTIDADE = dbo.TBL_ENTIDADES_LIMITE_CREDITO.CD_ENTIDADE GROUP BY dbo.TBL_ANALISE_CREDITO.CD_ENTIDADE, dbo.TBL_ANALISE_CREDITO.VL_LIMITE HAVING (dbo.TBL_ANALISE_CREDITO.CD_ENTIDADE = " & ed_Cliente.Text & ")"

                            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, rsValorLiberado, snSQL)

                            snSQL = String.Empty

                            If (.RecordCount > 0) Then
                                ' No row comes back when TBL_ANALISE_CREDITO has no row for the
                                ' customer. The Else then writes the text "0,00", with a comma
                                ' decimal, in the same style as the other zero defaults.
                                Me.ed_VlSaldo_Limite_Credito.Text = .Fields("VL_SALDO").Value
                            Else
                                Me.ed_VlSaldo_Limite_Credito.Text = "0,00"
                            End If

                            .Close()
                            ' Setting the variable to Nothing after Close makes the Finally check
                            ' skip. The Finally therefore closes the recordset only when an
                            ' exception left it open.
                            rsValorLiberado = Nothing
                        End With
                        Finally
                            If rsValorLiberado IsNot Nothing AndAlso rsValorLiberado.State = CInt(ObjectStateEnum.adStateOpen) Then rsValorLiberado.Close()
                        End Try
                    Else
                        Me.ed_VlLimite_Credito.Text = "0,00"
                        Me.ed_VlSaldo_Limite_Credito.Text = "0,00"
                    End If

                Case "Ordens de Compra"
                    Carrega_Grid_Ordem_Compra(Me.txt_Produto.Text)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' A click on dgv_Orcamentos_Clientes reloads the items of its current row. Clicks on an empty
    ''' grid are ignored.
    ''' </summary>
    Private Sub dgv_Pedidos_Click(sender As Object, e As EventArgs) Handles dgv_Orcamentos_Clientes.Click
        If dgv_Orcamentos_Clientes.RowCount > 0 Then
            Pesquisar_Orcamentos_Itens()
        End If
    End Sub

    Private Sub txt_Departamento_GotFocus(sender As Object, e As EventArgs) Handles txt_Departamento.GotFocus
        ComFocus(txt_Departamento, "Código do Departamento.", 0)
    End Sub

    ''' <summary>
    ''' Pressing the key held in Cd_Campo_Pesq opens the same department search as the button.
    ''' </summary>
    Private Sub txt_Departamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Departamento.KeyDown
        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Departamento_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Departamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Departamento.KeyPress
        ' Each typed character is swapped for the character whose code Numeros returns for the
        ' typed one. The field therefore accepts whatever Numeros lets through.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Departamento_LostFocus(sender As Object, e As EventArgs) Handles txt_Departamento.LostFocus
        SemFocus(txt_Departamento, 1)
    End Sub

    Private Sub txt_Departamento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Departamento.Validating

        Try

            ' Text equal to txt_DescCampo skips the whole check, so the label and the error state
            ' stay as they were.
            If txt_Departamento.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Departamento.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Departamento."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim SQL As String = ""

                With rs
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    SQL = "SELECT DS_DEPARTAMENTO FROM DBO.TBL_DEPARTAMENTOS WHERE CD_DEPARTAMENTO = " + CStr(txt_Departamento.Text)

                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, rs, SQL)

                    SQL = String.Empty

                    ' An unknown code sets the ErrorProvider message and cancels validation, which
                    ' keeps focus in the box until the code is fixed or cleared.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "Nenhum Registro Encontrado com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "")
                    End If

                    .Close()
                    rs = Nothing
                End With
            Else
                ' Blank or non-numeric text counts as valid. It clears the description and any
                ' earlier error instead of blocking focus.
                lbl_Departamento.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Departamento_Click(sender As Object, e As EventArgs) Handles btn_Departamento.Click

        Try

            ' frm_Nome is a value shared outside this form. It is set before the search form
            ' opens, so while the search runs it holds this form's Name followed by
            ' "_Departamento".
            frm_Nome = Me.Name & "_Departamento"

            Centra_Pesquisa(frm_PesqPadrao, "frm_Departamentos")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_SubDepartamento_GotFocus(sender As Object, e As EventArgs) Handles txt_SubDepartamento.GotFocus
        ComFocus(txt_SubDepartamento, "Código do Sub-Departamento.", 0)
    End Sub

    Private Sub txt_SubDepartamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_SubDepartamento.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                btn_SubDepartamento_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_SubDepartamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_SubDepartamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SubDepartamento_LostFocus(sender As Object, e As EventArgs) Handles txt_SubDepartamento.LostFocus
        SemFocus(txt_SubDepartamento, 1)
    End Sub

    ''' <summary>
    ''' Same checks as the department field. A found sub-department also fills txt_Departamento and
    ''' both labels from SEL_SUBDEPARTAMENTOS, so the two codes stay consistent.
    ''' </summary>
    Private Sub txt_SubDepartamento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_SubDepartamento.Validating

        Try

            If txt_SubDepartamento.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_SubDepartamento.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Sub-Departamento."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim SQL As String = ""

                With rs
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    SQL = "SELECT CD_DEPARTAMENTO, DS_DEPARTAMENTO, DS_SUBDEPARTAMENTO FROM DBO.SEL_SUBDEPARTAMENTOS " & _
                          "WHERE CD_SUBDEPARTAMENTO = " & CStr(txt_SubDepartamento.Text)

                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, rs, SQL)

                    SQL = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "Nenhum Registro Encontrado com este Código.")
                        e.Cancel = True
                    Else
                        ' Writing txt_Departamento.Text from code does not raise its Validating
                        ' event, so the department label is set here directly.
                        txt_Departamento.Text = .Fields("CD_DEPARTAMENTO").Value
                        lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                        lbl_SubDepartamento.Text = .Fields("DS_SUBDEPARTAMENTO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "")
                    End If

                    .Close()
                    rs = Nothing
                End With
            Else
                ' A blank or non-numeric sub-department code clears only its own label. Any
                ' department already shown stays.
                lbl_SubDepartamento.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_SubDepartamento_Click(sender As Object, e As EventArgs) Handles btn_SubDepartamento.Click

        Try

            ' Marks the caller as "_SubDepartamento" so this search can be told apart from the
            ' department search, which uses frm_PesqPadrao.
            frm_Nome = Me.Name & "_SubDepartamento"

            Centra_Pesquisa(frm_PesqSubDepartamentos, "")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Excluir_Item_Click(sender As Object, e As EventArgs)

        Try
            ' Sends the keystroke named by Busca_Descricao_Tecla(Cd_Excluir) to the focused
            ' control, reusing that control's key handling. The braces make SendKeys treat the
            ' name as a named key, so a name such as DEL is sent as {DEL}.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Multiplos_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The delivery date field reuses the ComFocus/SemFocus pair and the Numeros key filter used by
    ''' the department fields.
    ''' </summary>
    Private Sub txt_DtEntrega_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.GotFocus
        ComFocus(txt_DtEntrega, "Data de Saída.", 0)
    End Sub

    Private Sub txt_DtEntrega_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.LostFocus
        SemFocus(txt_DtEntrega, 1)
    End Sub

    Private Sub txt_DtEntrega_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEntrega.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class
