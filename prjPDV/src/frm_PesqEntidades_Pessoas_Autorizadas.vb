' A search dialog that lists the people authorized to buy for the customer typed on the main form,
' and lets the operator make one of them the buyer of the current sale. On load it sets up the
' grid and runs the query filtered by that customer code, binding the results to the grid and the
' navigation bar through one BindingSource. Selecting a row checks the sale total against that
' row's permitted value, updates the sale record, refreshes the main form label, calls GravarMD5
' and closes. The variables frm_Nome, frm_Chamou and Codigo_Pesquisado, declared outside this
' class, carry context to the screens opened from here and are reset on close.
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.BD
Imports nMivorio.Configuracoes
Imports nMivorio.Usuarios


Public Class frm_PesqEntidades_Pessoas_Autorizadas

#Region "Variaveis"

#End Region

#Region "Funções"

    ''' <summary>
    ''' Icons are taken from the main form's image list by fixed index; an index out of range is
    ''' reported through a plain message box rather than Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)             'DICA
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)     'SELECIONAR
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(22)         'CANCELAR
            btn_Pessoa_Autorizada.Image = frm_Principal.img_Menus.Images(10) 'CONTATOS
            btn_Visualizar_Entidade_Autorizada.Image = frm_Principal.img_Menus.Images(126) 'ENTIDADES
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    Private Sub Pesquisar()
        Try
            ' Val reads only the leading numeric part of the customer text, and converting to Long
            ' before concatenating keeps the filter numeric, e.g. "123abc" gives "CD_ENTIDADE =
            ' 123" and empty text gives "CD_ENTIDADE = 0".
            Dim str_Where As String = "CD_ENTIDADE = " & CLng(Val(frm_Principal.txt_Cliente.Text())).ToString()
            Dim myDs As New DataSet
            Dim myBindSrc As New BindingSource
            Dim str_Pesquisa As String
            str_Pesquisa = "SELECT CD_ITEM, " _
                            +          "CD_ENTIDADE, " _
                            +          "DS_ENTIDADE, " _
                            +          "CD_ENTIDADE_AUTORIZADA, " _
                            +          "DS_ENTIDADE_AUTORIZADA, " _
                            +          "NR_CPFCNPJ, " _
                            +          "NR_RG, " _
                            +          "VL_PERMITIDO " _
                            + "FROM DBO.SEL_ENTIDADES_PESSOAS_AUTORIZADAS " _
                            + "WHERE " + "(" + str_Where + ") " _
                            + "ORDER BY CD_ENTIDADE_AUTORIZADA"

            sta_Info.Text = "Aguarde... Pesquisando Dados."
            Loading_Inicia()
            ' The table name passed here must match the name looked up in DataMember below, or the
            ' binding fails.
            Set_Data_Pesquisa(str_Pesquisa, myDs, "SEL_ENTIDADES_PESSOAS_AUTORIZADAS", 0L)
            With myBindSrc
                .DataSource = myDs
                .DataMember = myDs.Tables("SEL_ENTIDADES_PESSOAS_AUTORIZADAS").TableName
            End With
            ' Sharing one BindingSource keeps the navigator's position and the grid's current row
            ' in step.
            Nav_Bar.BindingSource = myBindSrc
            dgv_Pesquisa.DataSource = myBindSrc

            ' When rows are found, focus goes to the grid so Enter can select the current row
            ' right away.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()
            str_Where = String.Empty
            str_Pesquisa = String.Empty
            sta_Info.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub Selecionar()
        Try
            ' With no rows CurrentRow would be Nothing, so the cell reads below would fail.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Atualizando Entidade Compradora."
            Application.DoEvents()
            ' Both sides are parsed as Double with the current culture, and only a strictly larger
            ' total is refused, e.g. total 150,00 against 100 blocks and keeps the dialog open,
            ' while 100 against 100 passes.
            If CDbl(frm_Principal.lbl_VlTotal_Venda.Text) > CDbl(dgv_Pesquisa.CurrentRow.Cells("VL_PERMITIDO").Value) Then
                MsgBox("VALOR DA VENDA SUPERIOR AO AUTORIZADO PARA A PESSOA SELECIONADA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Dim Cnx As ADODB.Connection = ConexaoBd.CnBanco
            ' Buyer and authorized entity are both set to the selected person's code, and the sale
            ' row is found through the code shown in the main form's st_PDV text.
            Dim query As String = ("UPDATE DBO.TBL_PDV " _
                                   & "SET CD_ENTIDADE_COMPRADORA = " & dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE_AUTORIZADA").Value & ", " _
                                   & "CD_ENTIDADE_AUTORIZADA = " & dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE_AUTORIZADA").Value _
                                   & " WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
            Cnx.Execute(query)
            ' The main form label is updated only after the UPDATE has executed without raising an
            ' error.
            frm_Principal.lbl_Pessoa_Compradora.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE_AUTORIZADA").Value
            ' GravarMD5 gets the same CD_PDV filter and table as the UPDATE and runs after it, so
            ' it works on the row as just changed.
            GravarMD5(String.Format("CD_PDV = {0}", frm_Principal.st_PDV.Text), "TBL_PDV", "")
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

#Region "Eventos"

    ''' <summary>
    ''' Clearing these values keeps the next screen from reading this form's context.
    ''' </summary>
    Private Sub frm_PesqEntidades_Pessoas_Autorizadas_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub frm_PesqEntidades_Pessoas_Autorizadas_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Enter (13) is marked handled so it is not processed further, and Esc (27) closes the
            ' dialog.
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                    "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqEntidades_Pessoas_Autorizadas_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)
            ' frm_Chamou is filled from frm_Nome only when empty, so an earlier caller's value is
            ' kept.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' No Try here, since Selecionar handles its own errors.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown

        Try
            ' Enter on the grid selects the current row, the same as the select button and a
            ' double click.
            If e.KeyCode = Keys.Enter Then
                Selecionar()
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            ' Columns are looked up by name before any data is bound, so they must already exist
            ' on the grid as defined at design time.
            dgv_Pesquisa.Columns("CD_ENTIDADE_AUTORIZADA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("VL_PERMITIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Turning off column generation keeps the bound grid to its defined columns instead of
            ' adding one per query field.
            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqEntidades_Pessoas_Autorizadas_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Alinha_Header runs first so that column generation is already off when Pesquisar sets
        ' the DataSource.
        Alinha_Header()
        Pesquisar()
    End Sub

    Private Sub btn_Visualizar_Entidade_Autorizada_Click(sender As Object, e As EventArgs) Handles btn_Visualizar_Entidade_Autorizada.Click
        If Me.dgv_Pesquisa.RowCount > 0 Then
            ' The marker "CHAMOU_CADASTRO" and the authorized person's entity code are left in
            ' shared variables for the customer screen opened next.
            frm_Nome = "CHAMOU_CADASTRO"
            Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE_AUTORIZADA").Value
            Get_Tela_Clientes(0L)
        End If
    End Sub

    Private Sub btn_Pessoa_Autorizada_Click(sender As Object, e As EventArgs) Handles btn_Pessoa_Autorizada.Click
        If Me.dgv_Pesquisa.RowCount > 0 Then
            frm_Nome = Me.Name
            ' Unlike the entity button, this passes CD_ITEM, the code of the authorization row
            ' itself, converted to Long.
            Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_ITEM").Value)
            Centra_Detalhamento(frm_Entidades_Pessoas_Autorizadas, 1L)
        End If
    End Sub

#End Region

End Class
