' Saves, reloads and totals cost-split rows for the launch number in ed_Lancamento and the origin
' code held in Me.Tag. Gravar validates the form and writes through the shared ADODB recordset
' TbDesdobramento, then sets Codigo_Pesquisado and calls Localizar. Localizar reopens that
' recordset on the view for one item and copies its columns into the controls. It then calls
' Carrega_Totais_Itens, which refreshes the count and sum and calls Carrega_Grid_Itens and
' Formata_Campos. Novo clears the form and can close the recordset so the next save opens a fresh
' insert cursor.
Imports ADODB
Imports prj_PDV.Procedures
Imports prj_PDV.Funcoes
Imports prj_PDV.Variaveis
Partial Public Class frm_Custos_Desdobramentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comando 0 marks a save started by the user, which also resets the buttons with
    ''' Controla_Botoes(4). Any other value saves without touching the buttons, as Novo's call after
    ''' its prompt does not.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try
            If Not btn_Salvar.Enabled Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."

            ' Each field is checked on its own, so every invalid field is flagged in one pass
            ' before the combined check below.
            If Not IsNumeric(txt_Centro_Custo.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_Centro_Custo, "Código do Centro de Custo é Obrigatório.")
            If Not IsNumeric(txt_VlCusto.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_VlCusto, "O Valor do Custo deve ser Maior que Zero.")
            ' Non-numeric text is flagged here the same way as a value not above zero.
            If Not IsNumeric(txt_NrPercentual.Text) OrElse CDbl(txt_NrPercentual.Text) <= 0 Then Provider_Erro(frm_Principal.ErrorProvider, txt_NrPercentual, "O Percentual deve ser Maior que Zero.")
            If Not IsDate(txt_DtLancamento.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_DtLancamento, "A Data de Lançamento é Obrigatório.")
            If Trim(ed_DtCompetencia.Text) = "" Then Provider_Erro(frm_Principal.ErrorProvider, ed_DtCompetencia, "A Competência é Obrigatório.")

            ' If Verifica_ErrorProvider reports a flagged field, the save stops with a message
            ' before the recordset is opened or changed.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Critical, My.Application.Info.Title) : Seta_Foco_Erro(frm_Principal.ErrorProvider, Me) : Exit Sub
            End If

            ' This runs before the values are written. Non-numeric cost or percent text becomes 0,
            ' and both are reformatted to "Standard", e.g. 1234.5 becomes 1,234.50 where comma
            ' groups and a dot decimal are used. CDbl below then parses that formatted text.
            Call Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."

            Dim Sql As String

            With TbDesdobramento

                ' A closed recordset, after Novo(2) or before any load, is opened with
                ' CD_LANCAMENTO = 0 only to get an updatable cursor over the table's columns for
                ' AddNew.
                If .State = ADODB.ObjectStateEnum.adStateClosed Then
                    Sql = "SELECT * FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = 0)"
                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Sql = String.Empty
                End If

                ' A non-numeric lbl_ID means no record is loaded, so a row is inserted. Otherwise
                ' the current row that Localizar positioned is updated in place.
                If Not IsNumeric(lbl_ID.Text) Then
                    .AddNew() 'Inclusão Obrigaoria para pegar o novo ID

                    Get_Item()

                    ' CD_USUARIO is set only on insert, so the creating user is kept on later
                    ' edits, while CD_USUARIOAT below is overwritten on every save.
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If

                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_LANCAMENTO").Value = ed_Lancamento.Text
                .Fields("DT_LANCAMENTO").Value = txt_DtLancamento.Text
                .Fields("DT_COMPETENCIA").Value = ed_DtCompetencia.Text
                .Fields("CD_ITEM").Value = ed_Item.Text
                ' Me.Tag is stored as the origin code, and the totals and grid queries filter on
                ' it. A row saved under one tag is listed only for the same tag.
                .Fields("CD_ORIGEM").Value = Me.Tag
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_CENTRO_CUSTO").Value = txt_Centro_Custo.Text
                .Fields("DS_NOME_FORMULARIO").Value = frm_Chamou_Custo
                .Fields("VL_CUSTO").Value = CDbl(txt_VlCusto.Text)
                .Fields("NR_PERCENTUAL").Value = CDbl(txt_NrPercentual.Text)

                ' The management account is optional: non-numeric text is stored as NULL rather
                ' than rejected.
                If IsNumeric(txt_Conta_Gerencial.Text) Then
                    .Fields("CD_CONTA_GERENCIAL").Value = txt_Conta_Gerencial.Text
                Else
                    .Fields("CD_CONTA_GERENCIAL").Value = DBNull.Value
                End If

                ' The payment date is optional in the same way: text that is not a date becomes
                ' NULL.
                If IsDate(txt_DtPagamento.Text) Then
                    .Fields("DT_PAGAMENTO").Value = txt_DtPagamento.Text
                Else
                    .Fields("DT_PAGAMENTO").Value = DBNull.Value
                End If

                ' The update time comes from Busca_DataHora_Servidor, not from the local clock.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                ' Update commits the pending insert or edit on the pessimistically locked cursor.
                ' A failure here goes to the Catch, which cancels the pending change.
                .Update()

            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            If Comando = 0 Then Controla_Botoes(4)
            ' After an insert, the new key is read with Busca_Identity for the table once Update
            ' has run. Both branches then reload the item through Localizar, which reopens
            ' TbDesdobramento on the view, so the next save edits the reloaded row.
            If Not IsNumeric(lbl_ID.Text) Then
                lbl_ID.Text = Busca_Identity("DBO.TBL_CUSTOS_DESDOBRADOS")
                Codigo_Pesquisado = CLng(ed_Item.Text) : Localizar()
            Else
                Codigo_Pesquisado = CLng(ed_Item.Text) : Localizar()
            End If

            Carrega_Totais_Itens()

            st_Status.Text = "Pronto."

        Catch ex As Exception

            ' CancelUpdate drops a pending AddNew or field edits, so the recordset is not left in
            ' edit mode for the next save.
            If TbDesdobramento.State = ADODB.ObjectStateEnum.adStateOpen Then TbDesdobramento.CancelUpdate()

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Codigo_Pesquisado is a one-shot input set by the caller: it is cleared right after the
    ''' query, so a later call made without setting it exits at once.
    ''' </summary>
    Private Sub Localizar()

        Try

            If Codigo_Pesquisado = 0 Then Exit Sub
            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            System.Windows.Forms.Application.DoEvents()

            Dim Sql As String = ""

            'Fecha cursor caso esteja aberto
            With TbDesdobramento

                ' ADODB will not open a recordset that is already open, so it is closed first.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' Example: launch 15 and item 3 give WHERE (CD_LANCAMENTO = 15) AND (CD_ITEM = 3).
                ' Non-numeric ed_Lancamento text makes CLng throw, which lands in the Catch.
                Sql = "SELECT * FROM DBO.SEL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM = " & Codigo_Pesquisado & ")"
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                Codigo_Pesquisado = 0
                Sql = String.Empty

                ' When no row matches, only the buttons are reset; Pesquisa and the totals refresh
                ' below are skipped.
                If .RecordCount <= 0 Then Controla_Botoes(4) : Exit Sub

                'FORMULÁRIO CHAMOU O MÓDULO
                If IsNumeric(.Fields("CD_ORIGEM").Value) Then Me.Tag = .Fields("CD_ORIGEM").Value

                'CÓDIGO IDENTIFICADOR DO REGISTRO
                If IsNumeric(.Fields("CD_ID").Value) Then lbl_ID.Text = .Fields("CD_ID").Value

                'CÓDIGO DO ITEM
                If IsNumeric(.Fields("CD_ITEM").Value) Then ed_Item.Text = .Fields("CD_ITEM").Value

                'CÓDIGO DO CENTRO DE CUSTO
                If IsNumeric(.Fields("CD_CENTRO_CUSTO").Value) Then txt_Centro_Custo.Text = .Fields("CD_CENTRO_CUSTO").Value

                'CÓDIGO DA CONTA GERENCIAL
                If IsNumeric(.Fields("CD_CONTA_GERENCIAL").Value) Then txt_Conta_Gerencial.Text = .Fields("CD_CONTA_GERENCIAL").Value

                'PERCENTUAL DO CUSTO
                If IsNumeric(.Fields("NR_PERCENTUAL").Value) Then txt_NrPercentual.Text = .Fields("NR_PERCENTUAL").Value

                'VALOR DO CUSTO
                If IsNumeric(.Fields("VL_CUSTO").Value) Then txt_VlCusto.Text = .Fields("VL_CUSTO").Value

                'DATA DE CADASTRO
                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value

                'DATA DE ATUALIZAÇÃO
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                'DATA DO LANÇAMENTO
                If IsDate(.Fields("DT_LANCAMENTO").Value) Then txt_DtLancamento.Text = .Fields("DT_LANCAMENTO").Value

                'DATA DA COMPETENCIA
                If Not IsDBNull(.Fields("DT_COMPETENCIA").Value) Then ed_DtCompetencia.Text = .Fields("DT_COMPETENCIA").Value

                'DATA DE PAGTO
                If IsDate(.Fields("DT_PAGAMENTO").Value) Then txt_DtPagamento.Text = .Fields("DT_PAGAMENTO").Value

                'ATUALIZA RELACIONAMENTOS
                st_Status.Text = "Aguarde... Atualizando Relacionamentos."

                System.Windows.Forms.Application.DoEvents()

                'IDENTIFICA USUÁRIO
                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value

                'IDENTIFICA USUÁRIO AT
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value

                'IDENTIFICA O CENTRO DE CUSTO
                If Not IsDBNull(.Fields("DS_CENTRO_CUSTO").Value) Then lbl_Centro_Custo.Text = .Fields("DS_CENTRO_CUSTO").Value

                'IDENTIFICA A CONTA GERENCIAL
                If Not IsDBNull(.Fields("DS_CONTA_GERENCIAL").Value) Then lbl_Conta_Gerencial.Text = .Fields("DS_CONTA_GERENCIAL").Value

            End With

            ' Pesquisa runs only after the controls are filled. Carrega_Totais_Itens then also
            ' reloads the grid and reformats the fields.
            Pesquisa()
            Carrega_Totais_Itens()
            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' With Comando 0, nothing happens unless btn_Novo is enabled. When btn_Editar is disabled, the
    ''' user is first asked whether to save through Gravar(0).
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)

        Try

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            System.Windows.Forms.Application.DoEvents()

            'Pergunta se pode salvar
            If Comando = 0 Then

                If Not btn_Novo.Enabled Then Exit Sub

                If Not btn_Editar.Enabled Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Gravar(0)
                End If

            End If

            ' Only Comando 2 closes the recordset. The next Gravar then reopens it with the
            ' CD_LANCAMENTO = 0 filter before inserting.
            If Comando = 2 AndAlso TbDesdobramento.State = ADODB.ObjectStateEnum.adStateOpen Then TbDesdobramento.Close()

            Type_Cast(Me)
            ' Formata_Campos puts 0 formatted as "Standard" back into the cleared numeric fields.
            Call Formata_Campos() : Call Controla_Botoes(1)

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub Carrega_Dados_Cabecalho()

        Try

            st_Status.Text = "Aguarde... Carregando dados Padrão."
            System.Windows.Forms.Application.DoEvents()

            Select Case Me.Tag

                Case "1"

                Case "2"

                Case "3"

                Case "4"

                Case "5"

                Case "6"


            End Select

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Writes the row count and the sum of VL_CUSTO for the current launch and origin into the
    ''' totals fields, then rebuilds the grid and reformats.
    ''' </summary>
    Private Sub Carrega_Totais_Itens()
        Try

            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            System.Windows.Forms.Application.DoEvents()

            Dim Sql As String
            Dim Origem As Object

            ' Once the recordset has a Source, the SQL below is not rebuilt and only Requery runs.
            ' Later changes to ed_Lancamento, Me.Tag or the parcel fields therefore do not change
            ' this filter.
            If TbDesdobramentoTotal.Source = "" Then

                With TbDesdobramentoTotal

                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                    Sql = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, ISNULL(SUM(VL_CUSTO),0) AS VL_TOTAL FROM DBO.SEL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND CD_ORIGEM = (" & Me.Tag & ")"

                    Origem = Me.Tag

                    ' Origins "10" and "11" also filter on the parcel item and parcel number read
                    ' from frm_Financeiro_Baixa_Titulos_Baixa. Example: launch 15, item 2, parcel
                    ' 3, tag 10 give (CD_LANCAMENTO = 15) AND (CD_ITEM_PARCELA = 2) AND
                    ' (NR_PARCELA = 3) AND CD_ORIGEM = (10).
                    Select Case Origem
                        Case "10"
                            Sql = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, ISNULL(SUM(VL_CUSTO),0) AS VL_TOTAL FROM DBO.SEL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM_PARCELA = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Item.Text) & ") AND (NR_PARCELA = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & ") AND CD_ORIGEM = (" & Me.Tag & ")"
                        Case "11"
                            Sql = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, ISNULL(SUM(VL_CUSTO),0) AS VL_TOTAL FROM DBO.SEL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM_PARCELA = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Item.Text) & ") AND (NR_PARCELA = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & ") AND CD_ORIGEM = (" & Me.Tag & ")"
                        Case Else
                            Sql = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, ISNULL(SUM(VL_CUSTO),0) AS VL_TOTAL FROM DBO.SEL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND CD_ORIGEM = (" & Me.Tag & ")"
                    End Select

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbDesdobramentoTotal, Sql)
                    Sql = String.Empty

                End With
            End If

            With TbDesdobramentoTotal

                ' Requery re-reads the stored query, so a row saved just before is counted.
                .Requery()

                ' SUM over no rows gives NULL, which ISNULL turns into 0. With no matches, both
                ' fields show 0 rather than failing on DBNull.
                ed_TotalQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                ed_TotalVl_Desdobrado.Text = .Fields("VL_TOTAL").Value

            End With

            Carrega_Grid_Itens()
            Formata_Campos()

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Numeric text fields that are not numeric are set to 0, and all four are rewritten in
    ''' "Standard" format with two decimals and group separators.
    ''' </summary>
    Private Sub Formata_Campos()
        Try

            st_Status.Text = "Aguarde... Formatando Campos."
            System.Windows.Forms.Application.DoEvents()

            If Not IsNumeric(txt_VlCusto.Text) Then txt_VlCusto.Text = 0
            If Not IsNumeric(txt_NrPercentual.Text) Then txt_NrPercentual.Text = 0

            If Not IsNumeric(ed_TotalQuantidade.Text) Then ed_TotalQuantidade.Text = 0
            If Not IsNumeric(ed_TotalVl_Desdobrado.Text) Then ed_TotalVl_Desdobrado.Text = 0

            txt_VlCusto.Text = Format(txt_VlCusto.Text, "Standard")
            txt_NrPercentual.Text = Format(txt_NrPercentual.Text, "Standard")
            ed_TotalQuantidade.Text = Format(ed_TotalQuantidade.Text, "Standard")
            ed_TotalVl_Desdobrado.Text = Format(ed_TotalVl_Desdobrado.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Each call fills a new DataSet through OleDb using the ADODB connection's string, separate
    ''' from TbDesdobramento. The filter has only launch and origin, so for origins "10" and "11" it
    ''' can list rows of other parcels that the totals leave out.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()

        Try

            Dim Sql As String
            Dim DsCusto As New DataSet
            Dim BsCusto As New BindingSource
            Dim AdpCusto As OleDb.OleDbDataAdapter

            Sql = "SELECT * FROM DBO.SEL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND CD_ORIGEM = (" & Me.Tag & ") ORDER BY CD_ITEM"

            st_Status.Text = "Aguarde... Pesquisando Itens."

            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            AdpCusto = New OleDb.OleDbDataAdapter(Sql, ConexaoBd.CnBanco.ConnectionString)
            AdpCusto.Fill(DsCusto, "SEL_CUSTOS_DESDOBRADOS")

            BsCusto.DataSource = DsCusto
            BsCusto.DataMember = DsCusto.Tables("SEL_CUSTOS_DESDOBRADOS").TableName

            dgv_Detalhamento.DataSource = BsCusto

            If dgv_Detalhamento.RowCount = 0 Then

                st_Status.Text = "Nenhum Registro Localizado."

            Else : If Linha_Atual > 0 Then
                    dgv_Detalhamento.Rows(0).Selected = False
                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                End If
            End If


            Loading_Fim()
            Sql = String.Empty

            st_Status.Text = "Pronto."

        Catch ex As Exception

            ' Loading_Fim also runs on failure, so the loading indicator started above is always
            ' closed.
            Loading_Fim()

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
