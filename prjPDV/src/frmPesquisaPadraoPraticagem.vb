''' <summary>
''' Generic search window built from a jalneMex.ParametrosPesquisa (title, SQL, the searchable
''' fields and the grid columns). Picking a row sets SelecionouRegistroPesquisa and leaves the
''' first column of the row in CodigosPesquisados (with multi-selection, the codes of every
''' selected row joined by commas). Written from its caller, TransmissaoNFCe.
''' </summary>
Public Class frmPesquisaPadraoPraticagem

    Private ReadOnly parametros As jalneMex.ParametrosPesquisa
    Private WithEvents cmbCampos As ComboBox
    Private WithEvents dgvPesquisa As DataGridView

    ''' <summary>Code(s) of the chosen row(s).</summary>
    Public Property CodigosPesquisados As String = ""

    Public Sub New(parametros As jalneMex.ParametrosPesquisa)
        InitializeComponent()
        Me.parametros = parametros
        Me.Text = parametros.tituloFormulario
        cmbCampos = parametros.GetComboBoxPesquisa()
        cmbCampos.Dock = DockStyle.Fill
        pnl_Campo.Controls.Add(cmbCampos)
        If cmbCampos.Items.Count > 0 Then cmbCampos.SelectedIndex = 0
        dgvPesquisa = parametros.GetGrid()
        dgvPesquisa.Dock = DockStyle.Fill
        dgvPesquisa.ReadOnly = True
        dgvPesquisa.AllowUserToAddRows = False
        dgvPesquisa.MultiSelect = parametros.habilitaMultSelecao
        dgvPesquisa.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        pnl_Grid.Controls.Add(dgvPesquisa)
        SelecionouRegistroPesquisa = False
    End Sub

    Private Sub Pesquisar()
        Try
            Dim Filtro As String = parametros.filtroSqlPesquisa
            If Trim(txt_Texto.Text) <> "" AndAlso cmbCampos.SelectedIndex >= 0 Then
                Dim Campo As String = parametros.GetCampoTabela(cmbCampos.SelectedIndex)
                Dim Condicao As String
                If parametros.GetMetodoPesquisaCampo(cmbCampos.SelectedIndex) Then
                    Condicao = Campo & " LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%'"
                Else
                    Condicao = Campo & " = " & Val(txt_Texto.Text)
                End If
                Filtro = If(Trim(Filtro) = "", Condicao, "(" & Filtro & ") AND " & Condicao)
            End If

            Dim Sql As String = parametros.sqlPesquisa
            If Trim(Filtro) <> "" Then Sql = Sql & " WHERE " & Filtro
            If Trim(parametros.groupBy) <> "" Then Sql = Sql & " GROUP BY " & parametros.groupBy
            If Trim(parametros.orderBy) <> "" Then Sql = Sql & " ORDER BY " & parametros.orderBy

            Dim Ds_Pesquisa As New DataSet
            Loading_Inicia()
            Set_Data_Pesquisa(Sql, Ds_Pesquisa, parametros.tabelaPesquisa, 0L)
            dgvPesquisa.DataSource = Ds_Pesquisa.Tables(parametros.tabelaPesquisa)
            Loading_Fim()

            If dgvPesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgvPesquisa.Focus()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Selecionar()
        Try
            If dgvPesquisa.CurrentRow Is Nothing Then Exit Sub
            Dim Codigos As New List(Of String)
            If parametros.habilitaMultSelecao Then
                For Each Linha As DataGridViewRow In dgvPesquisa.SelectedRows
                    Codigos.Add(Linha.Cells(0).Value & "")
                Next
            Else
                Codigos.Add(dgvPesquisa.CurrentRow.Cells(0).Value & "")
            End If
            CodigosPesquisados = String.Join(",", Codigos)
            SelecionouRegistroPesquisa = True
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        If e.KeyCode = Keys.Enter Then Pesquisar()
    End Sub

    Private Sub dgvPesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgvPesquisa.DoubleClick
        Selecionar()
    End Sub

    Private Sub dgvPesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvPesquisa.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            Selecionar()
        End If
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Pesquisar()
    End Sub

    Private Sub btn_Selecionar_Click(sender As Object, e As EventArgs) Handles btn_Selecionar.Click
        Selecionar()
    End Sub

    Private Sub frmPesquisaPadraoPraticagem_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class
