' Shows the current branch's stock materials from SEL_MATERIAIS_ESTOQUE, narrowed by the SQL
' fragment in txt_DescCampo, and lets the user choose one row. The chosen row's CD_MATERIAL is
' written into the main form's barcode box. On Shown the form loads images, hints and settings,
' then calls Pesquisar, which clears and refills Ds_Pesquisa and binds it through Bs_Pesquisa to
' the grid and Nav_Bar. The button, a double click or Enter on the grid all lead to Selecionar.
' Closing calls Loading_Fim and empties the shared frm_Nome and frm_Chamou.
Imports System.IO.Path
Imports System.IO.File

''' <summary>
''' Tela de pesquisa de materiais
''' </summary>
Public Class frm_PesqCod_Barras_Materiais_Duplicados

    ''' <summary>
    ''' Reused across searches; Pesquisar clears it before each fill so rows from an earlier search
    ''' do not pile up.
    ''' </summary>
    Dim Ds_Pesquisa As New DataSet
    ''' <summary>
    ''' The grid and Nav_Bar share this source, so both follow the same current row.
    ''' </summary>
    Dim Bs_Pesquisa As New BindingSource

#Region "Funções Locais"

    ''' <summary>
    ''' Indices 7, 11 and 9 point into frm_Principal.img_Menus. A failure here shows Err.Description
    ''' in a message box instead of going through Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus
            ' Toolbar de Botões
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Selecionar.Image = frm_Principal.img_Menus.Images(11)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch EX As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try

            ' With no caller recorded, this form's own name becomes the caller.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Ds_Pesquisa.Clear()
            'Perform the search and fill the data set.
            Dim SQL As String

            ' txt_DescCampo goes right after the closing parenthesis of the branch filter, with
            ' each "MATERIAIS." prefix removed so it names the view's columns. For example, "AND
            ' MATERIAIS.CD_CODBARRA = '7890'" becomes "AND CD_CODBARRA = '7890'". The fragment
            ' must therefore begin with a clause that can follow a WHERE condition.
            SQL = "SELECT CD_MATERIAL, " & "CD_CODBARRA, " & "DS_MATERIAL_NF, " & "DS_UNIDADE, " & "NR_SITTRIBUTARIA_ECF, " & "DS_MARCA, " & "NR_ESTOQUE_DISPONIVEL, " & "VL_VENDA, " & "AL_ICMS_DENTRO_UF " & "FROM DBO.SEL_MATERIAIS_ESTOQUE " & "WHERE (X_EXIBIR_PDV = 1) AND (CD_FILIAL = " & Codigo_Filial & String.Format(") {0}", txt_DescCampo.Replace("MATERIAIS.", ""))
            sta_Info.Text = "Aguarde... Pesquisando Dados."

            ' The main form's barcode box is emptied before the search, so it stays blank if the
            ' user closes without selecting.
            frm_Principal.txt_Codigo_Barra.Text = ""

            ' Loading_Fim is not called in this method; FormClosed and btn_Sair_Click call it.
            Loading_Inicia()

            ' The table name passed here must match the one DataMember looks up below; otherwise
            ' Tables(...) returns Nothing and the next line throws.
            Set_Data_Pesquisa(SQL, Ds_Pesquisa, "SEL_MATERIAIS_ESTOQUE", 0)
            Bs_Pesquisa.DataSource = Ds_Pesquisa
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_MATERIAIS_ESTOQUE").TableName

            'Bind the navigation bar to the BindingSource.
            Nav_Bar.BindingSource = Bs_Pesquisa

            'Bind the DataGridView to the BindingSource.
            dgv_Pesquisa.DataSource = Bs_Pesquisa

            ' Read after binding, so RowCount reflects the rows the query returned.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique Seus Critérios De Pesquisa.", vbInformation, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Dim Retorno_Erro As String = String.Empty


            sta_Info.Text = "Pronto."
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Selecionar()
        Try
            ' Stops here on an empty grid, so CurrentRow is never read without a row.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."
            ' Lets the status text repaint before the main form is updated and this form closes.
            Application.DoEvents()

            ' The material code, not the barcode, goes into the barcode box. The label change
            ' below marks that box as holding a product code.
            frm_Principal.txt_Codigo_Barra.Text = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
            frm_Principal.lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO"

            ' An empty message clears any error shown on the main form's field.
            Provider_Erro(frm_Principal.ErrorProvider, frm_Principal.txt_Codigo_Barra, "")

            Me.Close()
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try

            ' Each column name must match a grid column, and those match the aliases in the SELECT
            ' of Pesquisar.
            dgv_Pesquisa.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_CODBARRA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_MATERIAL_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_UNIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_SITTRIBUTARIA_ECF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_MARCA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_ESTOQUE_DISPONIVEL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("VL_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("AL_ICMS_DENTRO_UF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Switched off after alignment, so later rebinds keep the existing columns instead of
            ' generating new ones.
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Funções do Formulário"

    ''' <summary>
    ''' Emptying the shared names means the next search form starts with no recorded caller.
    ''' </summary>
    Private Sub frm_PesqMateriais_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Loading_Fim()
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqMateriais_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Enter (13) is marked handled and goes no further. Grid selection on Enter comes from
            ' dgv_Pesquisa_KeyDown. Esc (27) closes the form.
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Settings and header alignment are applied here and again in Shown, after the data is bound.
    ''' </summary>
    Private Sub frm_PesqMateriais_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Carrega_Configuracoes_Formulario(Me)
            Alinha_Header()
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqMateriais_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Carrega_Imagens()
            ' Carrega Dicas Da Barra de Menus
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)
            If frm_Chamou = "" Then frm_Chamou = frm_Nome
            ' The query runs in Shown rather than Load, so the form is already visible while it
            ' searches.
            Pesquisar()
            ' Headers are aligned again once binding has produced the data columns.
            Alinha_Header()
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Funções do Menu"

    Private Sub btn_Selecionar_Click(sender As Object, e As EventArgs) Handles btn_Selecionar.Click
        Try
            Selecionar()
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loading_Fim runs here and again in FormClosed, which Close triggers.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Loading_Fim()
            Me.Close()
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Funções da Tabela"

    ''' <summary>
    ''' A double click selects the current row, the same as the Selecionar button.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Try
            Selecionar()
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enter on the grid selects the current row directly.
    ''' </summary>
    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    Selecionar()
            End Select
        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
