' Maintains the credit-analysis record of a single entity on this form: it creates, edits,
' cancels, deletes, saves and reloads the main row, and fills the partner, guarantee and asset
' grids. Most actions check the enabled state of a toolbar button first and then pass a mode code
' (1, 3 or 4) to Controla_Botoes. Gravar writes the main row through the shared ADODB recordset
' TbAnalise_Credito. When the credit limit differs from Vl_Limite, it also inserts a history row
' through CnBanco, then calls Localizar. Localizar reopens that recordset from the
' SEL_ANALISE_CREDITO view for Codigo_Pesquisado, so callers must set Codigo_Pesquisado first; it
' is reset to 0 once the query has run. The grids are filled by separate OleDb adapters, each
' filtered by the entity code in lbl_Cod.
Imports System.Data.OleDb
Imports ADODB

Imports Mivorio.Empresarial.Entities

Partial Public Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Before configuring the report, a user holding the X_ALTERAR permission is offered a save
    ''' through Gravar(0) when the edit button is disabled. The shared formula string is then
    ''' cleared before Centra_Relatorio is called with the report layout file.
    ''' </summary>
    Private Sub Relatorio()

        Dim Parametros As String = ""

        Try

            If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                If btn_Editar.Enabled = False Then
                    ' Style 36 is vbYesNo (4) plus vbQuestion (32).
                    If MsgBox("Salvar Registro?", 36, My.Application.Info.Title) = vbYes Then Gravar(0)
                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."

            System.Windows.Forms.Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            Ds_Formula_Relatorio = ""

            Centra_Relatorio("rel_Analise_Credito.lay", "ANALISE DE CREDITO.", "Relatório de Analise de Crédito", False, 0)


        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
    ''' <summary>
    ''' Comando 0 is the user's own New action: it stops if btn_Novo is disabled and offers to save
    ''' a pending edit. Comando 2 is used after a delete or cancel and closes the recordset. Any
    ''' other value skips both branches and only resets the form and the buttons.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            System.Windows.Forms.Application.DoEvents()

            If Comando = 0 Then

                If btn_Novo.Enabled = False Then Exit Sub

                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", 36, My.Application.Info.Title) = vbYes Then Gravar(0)
                End If


            End If

            If Comando = 2 Then

                ' State 1 means open. Closing the recordset here makes the State = 0 branch in
                ' Gravar reopen it on an empty selection.
                If TbAnalise_Credito.State = 1 Then TbAnalise_Credito.Close()

            End If


            Type_Cast(Me)

            Controla_Botoes(1)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Runs only while btn_Editar is enabled. It passes mode 3 to Controla_Botoes and puts the
    ''' cursor in the annual revenue field when that field can take focus.
    ''' </summary>
    Private Sub Alterar()

        Try

            If btn_Editar.Enabled = False Then Exit Sub

            Controla_Botoes(3)

            If txt_VlFaturamento_Anual.Enabled = True Then txt_VlFaturamento_Anual.Focus()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)


        End Try

    End Sub
    ''' <summary>
    ''' Discards unsaved changes. If lbl_Cod holds a number, the entity is reloaded from the
    ''' database through Localizar. Otherwise the form is cleared and the buttons return to mode 1.
    ''' </summary>
    Private Sub Cancelar()

        Try

            If IsNumeric(lbl_Cod.Text) Then
                Codigo_Pesquisado = lbl_Cod.Text
                Localizar()

            Else
                Type_Cast(Me)
                Controla_Botoes(1)

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
    ''' <summary>
    ''' For a loaded entity, the six detail tables are deleted first and the main
    ''' TBL_ANALISE_CREDITO row last, all filtered by the same CD_ENTIDADE. When no entity code is
    ''' loaded, the user only confirms abandoning the new record.
    ''' </summary>
    Private Sub Excluir()

        Try

            If btn_Excluir.Enabled = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."

            System.Windows.Forms.Application.DoEvents()

            If IsNumeric(lbl_Cod.Text) Then

                ' Adding 256 (vbDefaultButton2) makes No the default button, so pressing Enter
                ' does not confirm the deletion.
                If MsgBox("Confirma Exclusão dos Dados de Análise de Crédito da Entidade : " & lbl_Entidade.Text & "?" & vbCrLf & "TODAS AS INFORMAÇÕES SERÃO EXCLUÍDAS!", 36 + 256, My.Application.Info.Title) = vbNo Then Exit Sub

                Call Loading_Inicia()

                ' The code is concatenated into the filter text; the IsNumeric check above limits
                ' it to a numeric value.
                Deleta_Dados("TBL_ANALISE_CREDITO_SOCIOS", "(CD_ENTIDADE = " & lbl_Cod.Text & ")")
                Deleta_Dados("TBL_ANALISE_CREDITO_CONTAS", "(CD_ENTIDADE = " & lbl_Cod.Text & ")")
                Deleta_Dados("TBL_ANALISE_CREDITO_CONSULTAS", "(CD_ENTIDADE = " & lbl_Cod.Text & ")")
                Deleta_Dados("TBL_ANALISE_CREDITO_REFERENCIAS", "(CD_ENTIDADE = " & lbl_Cod.Text & ")")
                Deleta_Dados("TBL_ANALISE_CREDITO_BENS", "(CD_ENTIDADE = " & lbl_Cod.Text & ")")
                Deleta_Dados("TBL_ANALISE_CREDITO_GARANTIA", "(CD_ENTIDADE = " & lbl_Cod.Text & ")")
                Deleta_Dados("TBL_ANALISE_CREDITO", "(CD_ENTIDADE = " & lbl_Cod.Text & ")")

            Else

                If MsgBox("Cancelar Cadastro?", 36 + 256, My.Application.Info.Title) = vbNo Then Exit Sub

            End If

            ' Runs in both branches. Mode 2 closes the recordset and clears the form, so no
            ' deleted or abandoned data stays on screen.
            Novo(2)

            If txt_VlFaturamento_Anual.Enabled = True Then txt_VlFaturamento_Anual.Focus()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
    ''' <summary>
    ''' Comando 0 moves the buttons to mode 4 after the save; other values leave the buttons as they
    ''' are. The current limit is then compared with Vl_Limite to decide whether a history row is
    ''' needed, and the record is reloaded.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Try

            If btn_Salvar.Enabled = False Then Exit Sub

            ' Sends a Tab keystroke to move focus off the current field before the field values
            ' are read.
            System.Windows.Forms.SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."

            ' A non-numeric lbl_Cod makes CDbl throw, and the exception goes to the Catch block
            ' instead of this message.
            If CDbl(lbl_Cod.Text) <= 0 Then
                Call MsgBox("Nenhuma Entidade foi Selecionada.", 16, My.Application.Info.Title)

                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."

            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            With TbAnalise_Credito
                Dim SQL As String = ""

                ' State 0 means closed. The WHERE CD_ENTIDADE = 0 query opens an updatable, empty
                ' set that AddNew can append to. The arguments 2, 2 are adOpenDynamic and
                ' adLockPessimistic.
                If .State = 0 Then
                    SQL = "SELECT * FROM DBO.TBL_ANALISE_CREDITO WHERE (CD_ENTIDADE = 0)"
                    .Open(SQL, , 2, 2) : SQL = String.Empty
                End If

                ' When no row exists for Cod_Entidade, a new row is added and stamped with its
                ' creating user. Otherwise the fields below overwrite the current row of the
                ' recordset, which Localizar loaded.
                If Busca_Count("TBL_ANALISE_CREDITO", "CD_ENTIDADE = " & Cod_Entidade) <= 0 Then
                    .AddNew()

                    .Fields("CD_USUARIO").Value = Codigo_Usuario

                End If

                .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                .Fields("CD_ENTIDADE").Value = Me.lbl_Cod.Text

                .Fields("DT_FUNDACAO").Value = txt_DtFundacao.Text
                .Fields("VL_FATURAMENTO_ANUAL").Value = CDbl(txt_VlFaturamento_Anual.Text)
                .Fields("VL_LIMITE").Value = CDbl(txt_VlLimite_Credito.Text)

                ' The update timestamp comes from Busca_DataHora_Servidor(1) rather than from the
                ' local clock.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(1)

                .Update()

            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            If Comando = 0 Then

                Controla_Botoes(4)

            End If

            Codigo_Pesquisado = Me.lbl_Cod.Text

            ' A history row is written only when the limit is above zero and differs from the last
            ' loaded or saved value. Example: Vl_Limite is 1000 and the user enters 1500, so the
            ' row stores VL_LIMITE_ATUAL 1500 and VL_LIMITE_ANTERIOR 1000.
            If CDbl(txt_VlLimite_Credito.Text) > 0 Then

                If Vl_Limite <> txt_VlLimite_Credito.Text Then

                    With CnBanco

                        frm_Principal.st_Status.Text = "Aguarde... Gravando Histórico Limite de Crédito."

                        System.Windows.Forms.Application.DoEvents()

                        ' The numbers go into the SQL as literals, and commas become dots so the
                        ' decimal separator is a point. Example: "1.500,50" becomes 1500.5 through
                        ' CDbl, CStr gives "1500,5" under a comma-decimal culture, and Replace
                        ' turns it into "1500.5".
                        Dim SQL As String = "INSERT DBO.TBL_ENTIDADES_LIMITE_CREDITO_HISTORICO " & _
                                "(" & _
                                    "CD_ENTIDADE, " & _
                                    "CD_USUARIO, " & _
                                    "CD_USUARIOAT, " & _
                                    "VL_LIMITE_ATUAL, " & _
                                    "VL_LIMITE_ANTERIOR" & _
                                ")" & _
                                "VALUES " & _
                                            "(" & Cod_Entidade & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & _
                                             Replace(CStr(CDbl(txt_VlLimite_Credito.Text)), ",", ".") & ", " & _
                                             Replace(CStr(CDbl(Vl_Limite)), ",", ".") & ")"
                        .Execute(SQL)

                    End With

                    Carrega_Grid_Historico()

                End If

            End If

            ' Updating the baseline here means that saving again without changing the limit logs
            ' no second history row.
            Vl_Limite = txt_VlLimite_Credito.Text

            Localizar()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' A failure after AddNew or an edit leaves pending changes on the open recordset.
            ' CancelUpdate drops them so the next Update does not carry them along.
            If TbAnalise_Credito.State = 1 Then TbAnalise_Credito.CancelUpdate()
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
    ''' <summary>
    ''' Clears the form first, so any field whose value fails its IsNumeric, IsDate or null check
    ''' stays cleared. Codigo_Pesquisado is the only input and is consumed by this call.
    ''' </summary>
    Private Sub Localizar()

        Try

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."

            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            Dim SQL As String = ""

            With TbAnalise_Credito

                ' ADO will not run Open on a recordset that is already open, so an earlier
                ' selection is closed first.
                If .State = 1 Then .Close()

                SQL = "SELECT * FROM DBO.SEL_ANALISE_CREDITO WHERE (CD_ENTIDADE = " & Codigo_Pesquisado & ")"

                .Open(SQL, , 2, 2)

                Codigo_Pesquisado = 0 : SQL = String.Empty

                If IsNumeric(.Fields("CD_ENTIDADE").Value) Then Me.lbl_Cod.Text = .Fields("CD_ENTIDADE").Value
                If IsNumeric(.Fields("VL_FATURAMENTO_ANUAL").Value) Then Me.txt_VlFaturamento_Anual.Text = .Fields("VL_FATURAMENTO_ANUAL").Value
                If IsNumeric(.Fields("VL_LIMITE").Value) Then Me.txt_VlLimite_Credito.Text = .Fields("VL_LIMITE").Value

                ' The foundation date is shown as dd/MM/yyyy. The registration and update dates
                ' are assigned in whatever text form the value converts to.
                If IsDate(.Fields("DT_FUNDACAO").Value) Then Me.txt_DtFundacao.Text = Format(CDate(.Fields("DT_FUNDACAO").Value), "dd/MM/yyyy")
                If IsDate(.Fields("DT_CADASTRO").Value) Then Me.lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then Me.lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                ' Vl_Limite keeps the stored limit as the baseline that Gravar compares against
                ' before writing limit history.
                If IsNumeric(.Fields("VL_LIMITE").Value) Then Vl_Limite = .Fields("VL_LIMITE").Value

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."

                System.Windows.Forms.Application.DoEvents()

                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then Me.lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then Me.lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value

                If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then Me.lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value

            End With

            ' Mode 4 is the same button state Gravar sets after a save with Comando 0.
            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
    ''' <summary>
    ''' Non-numeric money fields are first replaced with 0. Format "Standard" then gives thousands
    ''' separators and two decimals, so "1500" becomes "1,500.00" (or "1.500,00" under a
    ''' comma-decimal culture) and empty text becomes "0.00".
    ''' </summary>
    Private Sub Formata_Campos()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."

            System.Windows.Forms.Application.DoEvents()

            If Not IsNumeric(txt_VlFaturamento_Anual.Text) Then txt_VlFaturamento_Anual.Text = 0
            If Not IsNumeric(txt_VlLimite_Credito.Text) Then txt_VlLimite_Credito.Text = 0
            If Not IsNumeric(txt_Valor_Bem.Text) Then txt_Valor_Bem.Text = 0
            If Not IsNumeric(txt_Cotas_Socio.Text) Then txt_Cotas_Socio.Text = 0
            If Not IsNumeric(txt_Garantia_Valor.Text) Then txt_Garantia_Valor.Text = 0

            txt_VlFaturamento_Anual.Text = Format(txt_VlFaturamento_Anual.Text, "Standard")
            txt_VlLimite_Credito.Text = Format(txt_VlLimite_Credito.Text, "Standard")
            txt_Valor_Bem.Text = Format(txt_Valor_Bem.Text, "Standard")
            txt_Cotas_Socio.Text = Format(txt_Cotas_Socio.Text, "Standard")
            txt_Garantia_Valor.Text = Format(txt_Garantia_Valor.Text, "Standard")

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
    ''' <summary>
    ''' Each call builds a new DataSet and BindingSource and attaches it to both the navigator and
    ''' the grid, replacing the previous binding. The literal 'Remover' column X_EXCLUIR gives every
    ''' row the same text in its X_EXCLUIR cell.
    ''' </summary>
    Private Sub Carrega_Grid_Socios()

        Try

            Dim SQL As String

            If Not IsNumeric(txt_Bacen.Text) Then lbl_Bacen.Text = ""

            Dim DsOS As New DataSet
            Dim BsOS As New BindingSource

            SQL = "SELECT CD_ID, " & _
                         "CD_ENTIDADE, " & _
                         "CD_USUARIO, " & _
                         "CD_USUARIOAT, " & _
                         "DS_SOCIO, " & _
                         "DS_CARGO, " & _
                         "NR_CPFCNPJ, " & _
                         "NR_COTAS, " & _
                         "DT_SOCIEDADE, " & _
                         "DS_OBS, " & _
                         "DT_CADASTRO, " & _
                         "DT_ATUALIZACAO, " & _
                         "'Remover' AS X_EXCLUIR " & _
                  "FROM DBO.TBL_ANALISE_CREDITO_SOCIOS " & _
                  "WHERE (CD_ENTIDADE = ?) " & _
                  "ORDER BY CD_ID"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Sócios."

            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            Dim Dta_Grid As New OleDbDataAdapter(SQL, CnBanco.ConnectionString)
            ' OleDb binds "?" markers by position, so the name passed here is not matched against
            ' the SQL text.
            Dta_Grid.SelectCommand.Parameters.AddWithValue("CD_ENTIDADE", lbl_Cod.Text)

            Dta_Grid.Fill(DsOS, "TBL_ANALISE_CREDITO_SOCIOS")

            'Attribui o DataSet a BindingSource
            BsOS.DataSource = DsOS
            BsOS.DataMember = DsOS.Tables("TBL_ANALISE_CREDITO_SOCIOS").TableName

            'Adiciona a BindingSource ao BindingNavigator
            nav_Bar_Socios.BindingSource = BsOS

            'Adiciona a BindingSource ao DataGridView
            dgv_Socios.DataSource = BsOS

            ' After binding, the first row can start out selected; clearing that selection leaves
            ' the grid with no row highlighted.
            If dgv_Socios.RowCount = 0 Then
                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."
            Else
                dgv_Socios.Rows(0).Selected = False
            End If

            ' Closes the loading indicator that Loading_Inicia opened earlier in this method.
            Loading_Fim()

            SQL = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Follows the same fill-and-bind steps as the partners grid. CD_ENTIDADE is used only in the
    ''' filter and is not selected, so the grid has no entity column.
    ''' </summary>
    Private Sub Carrega_Grid_Garantia()

        Try

            Dim SQL As String

            Dim DsOS As New DataSet
            Dim BsOS As New BindingSource

            SQL = "SELECT CD_ID, " & _
                  "CD_USUARIO, " & _
                  "CD_USUARIOAT, " & _
                  "DS_GARANTIA, " & _
                  "DS_TIPO, " & _
                  "DS_OBS, " & _
                  "DT_CADASTRO, " & _
                  "DT_ATUALIZACAO, " & _
                  "VL_GARANTIA, " & _
                  "'Remover' AS X_EXCLUIR " & _
                  "FROM DBO.TBL_ANALISE_CREDITO_GARANTIA " & _
                  "WHERE (CD_ENTIDADE = ?) " & _
                  "ORDER BY CD_ID"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Garantia/Propriedades."

            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            Dim Dta_Grid As New OleDbDataAdapter(SQL, CnBanco.ConnectionString)
            Dta_Grid.SelectCommand.Parameters.AddWithValue("CD_ENTIDADE", lbl_Cod.Text)

            Dta_Grid.Fill(DsOS, "TBL_ANALISE_CREDITO_GARANTIA")

            'Attribui o DataSet a BindingSource
            BsOS.DataSource = DsOS
            BsOS.DataMember = DsOS.Tables("TBL_ANALISE_CREDITO_GARANTIA").TableName

            'Adiciona a BindingSource ao BindingNavigator
            nav_Bar_Garantia.BindingSource = BsOS

            'Adiciona a BindingSource ao DataGridView
            dgv_Garantia.DataSource = BsOS

            If dgv_Garantia.RowCount = 0 Then
                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."
            Else
                dgv_Garantia.Rows(0).Selected = False
            End If

            Loading_Fim()

            SQL = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as the partners grid, including clearing lbl_Bacen when txt_Bacen is
    ''' not numeric. The X_EXCLUIR column sits in the middle of the select list rather than at the
    ''' end.
    ''' </summary>
    Private Sub Carrega_Grid_Bens()

        Try

            Dim SQL As String

            If Not IsNumeric(txt_Bacen.Text) Then lbl_Bacen.Text = ""

            Dim DsOS As New DataSet
            Dim BsOS As New BindingSource

            SQL = "SELECT CD_ID, " & _
                  "CD_ENTIDADE, " & _
                  "CD_USUARIO, " & _
                  "CD_USUARIOAT, " & _
                  "DS_ENDERECO, " & _
                  "DS_TIPO, " & _
                  "DT_CADASTRO, " & _
                  "DT_ATUALIZACAO, " & _
                  "VL_BEM, " & _
                  "'Remover' AS X_EXCLUIR, " & _
                  "DS_LOCALIDADE, " & _
                  "DS_OBSERVACOES, " & _
                  "DS_NOME_PROPRIEDADE " & _
                  "FROM DBO.TBL_ANALISE_CREDITO_BENS " & _
                  "WHERE (CD_ENTIDADE = ?) " & _
                  "ORDER BY CD_ID"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Bens/Propriedades."

            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            Dim Dta_Grid As New OleDbDataAdapter(SQL, CnBanco.ConnectionString)
            Dta_Grid.SelectCommand.Parameters.AddWithValue("CD_ENTIDADE", lbl_Cod.Text)

            Dta_Grid.Fill(DsOS, "TBL_ANALISE_CREDITO_BENS")

            'Attribui o DataSet a BindingSource
            BsOS.DataSource = DsOS
            BsOS.DataMember = DsOS.Tables("TBL_ANALISE_CREDITO_BENS").TableName

            'Adiciona a BindingSource ao BindingNavigator
            nav_Bar_Bens.BindingSource = BsOS

            'Adiciona a BindingSource ao DataGridView
            dgv_Bens.DataSource = BsOS

            If dgv_Bens.RowCount = 0 Then
                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."
            Else
                dgv_Bens.Rows(0).Selected = False
            End If

            Loading_Fim()

            SQL = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
