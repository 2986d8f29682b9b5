' Loads a saved pre-sale into the form, prepares the form for a new entry, rebuilds the displayed
' totals and looks up a salesperson's stock location. Localizar queries the pre-sale by
' Codigo_Pesquisado into TbNFEntrada and copies its fields onto the form. It then calls
' Carrega_Totais_NF, which reads the totals row using the code that Localizar placed in lbl_Cod.
' Carrega_Totais_NF ends with Formata_Campos, the same formatting step Novo uses after Type_Cast.
' Every method reports exceptions through Trata_Erros and returns normally, and progress is shown
' in frm_Principal's status bar.
Imports ADODB
Imports MRG.Controls.UI
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

    Private Sub Localizar()
        Try
            ' Zero means no code was chosen. The variable is reset right after the query opens, so
            ' a second call without a new search stops here.
            If Codigo_Pesquisado = 0 Then
                Exit Sub
            End If

            Call Type_Cast(Me)

            If TbNFEntrada Is Nothing Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Call Loading_Inicia()

            With TbNFEntrada
                ' An open ADODB recordset must be closed before Open can run with new SQL.
                If .State = 1 Then .Close()

                Loading.LoadingCircleControl.Active = True
                ' The code is concatenated without quotes, so the query only parses when
                ' Codigo_Pesquisado is numeric.
                Dim Select_Str As String = "SELECT * FROM DBO.SEL_PDV_PRE_VENDA WHERE (CD_PRE_VENDA = " & Codigo_Pesquisado & ")"

                ' No connection argument is passed, so Open uses the connection already set as
                ' TbNFEntrada's ActiveConnection.
                .Open(Select_Str, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                'FECHA A VARIAVEL PARA O FILTRO DE CONSULTA
                Codigo_Pesquisado = Nothing
                Select_Str = String.Empty

                ' When no row is found, the method stops here after Loading_Fim closes the
                ' indicator started by Loading_Inicia, and it skips the totals and button updates.
                If .RecordCount <= 0 Then
                    Call Loading_Fim()
                    Exit Sub
                End If

                ' Each value is copied only when it passes its check, so a null column leaves that
                ' box with its earlier text. lbl_Cod must be filled here because Carrega_Totais_NF
                ' builds its query from lbl_Cod.Text.
                If IsNumeric(.Fields("CD_PRE_VENDA").Value) Then txt_Codigo.Text = .Fields("CD_PRE_VENDA").Value
                If IsNumeric(.Fields("CD_PRE_VENDA").Value) Then lbl_Cod.Text = .Fields("CD_PRE_VENDA").Value
                If IsNumeric(.Fields("CD_VENDEDOR").Value) Then txt_Vendedor.Text = .Fields("CD_VENDEDOR").Value
                If IsNumeric(.Fields("CD_CARTEIRA").Value) Then txt_Carteira.Text = .Fields("CD_CARTEIRA").Value
                If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) Then txt_FrPagto.Text = .Fields("CD_FORMA_PAGAMENTO").Value
                If IsNumeric(.Fields("CD_STATUS").Value) Then ed_Status.Text = .Fields("CD_STATUS").Value
                If IsNumeric(.Fields("CD_CLIENTE").Value) Then txt_Cliente.Text = .Fields("CD_CLIENTE").Value
                If IsNumeric(.Fields("VL_DESCONTO").Value) Then txt_VlDesconto.Text = .Fields("VL_DESCONTO").Value
                If IsNumeric(.Fields("VL_ACRESCIMO").Value) Then txt_VlAcrescimo.Text = .Fields("VL_ACRESCIMO").Value
                If Not IsDBNull(.Fields("DS_OBSERVACOES").Value) Then txt_OBS.Text = .Fields("DS_OBSERVACOES").Value
                If IsDate(.Fields("DT_EMISSAO").Value) Then txt_DtEmissao.Text = .Fields("DT_EMISSAO").Value
                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                If Not IsDBNull(.Fields("CD_TABELA_PRECO").Value) Then txt_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                If Not IsDBNull(.Fields("CD_TABELA_PRECO").Value) Then lbl_Tabela_Preco.Text = .Fields("DS_TABELA_PRECO").Value

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                If Not IsDBNull(.Fields("DS_VENDEDOR").Value) Then lbl_Vendedor.Text = .Fields("DS_VENDEDOR").Value
                If Not IsDBNull(.Fields("DS_CARTEIRA").Value) Then lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                If Not IsDBNull(.Fields("DS_FORMA_PAGAMENTO").Value) Then lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                If Not IsDBNull(.Fields("DS_STATUS").Value) Then lbl_Status.Text = .Fields("DS_STATUS").Value

                ' Only DS_CLIENTE is tested; the document number, state registration and
                ' city/state fields are joined into the same label.
                If Not IsDBNull(.Fields("DS_CLIENTE").Value) Then lbl_Cliente.Text = .Fields("DS_CLIENTE").Value & "  CNPJ: " & .Fields("NR_CPFCNPJ_CLIENTE").Value & "  INSC. ESTADUAL: " & .Fields("NR_IE_CLIENTE").Value & "  -  " & .Fields("DS_CIDADE_CLIENTE").Value & "/" & .Fields("DS_UF_CLIENTE").Value

                'MOSTRA LABELS DE RELACIONAMENTO DA CONSULTA

                lbl_Cliente.Text += Get_Limite_Credito_Extenso(txt_Cliente.Text)

                Loading.LoadingCircleControl.Active = False

            End With

            If Not frm_Chamou = "CHAMOU_CADASTRO" And Not frm_Nome = "CHAMOU_CADASTRO" Then
                ' Txt_DescCampo keeps the focused control's text. The txt_VlAcrescimo Validating
                ' handler compares against it and skips Formata_Campos when the text has not
                ' changed.
                If Not ActiveControl Is Nothing Then Txt_DescCampo = ActiveControl.Text 'CARREGA O VALOR DE RESULTADO DA 1 COLUNA NO GRID de PESQUISA
            End If

            ' This must follow the field copy, because the totals query reads lbl_Cod.
            Call Carrega_Totais_NF()

            Call Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region " INSERT / UPDATE / DELETE "

    ''' <summary>
    ''' Comando 0 runs the button checks and may save first. Comando 2 closes TbNFEntrada before the
    ''' form is reset. Any other value goes straight to the reset.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            If Comando = 0 Then
                ' With the Novo button disabled, the command ends here and the form is not reset.
                If btn_Novo.Enabled = False Then Exit Sub
                ' When Editar is disabled, the user is asked whether to save. Yes calls Gravar(0)
                ' before Type_Cast runs, and No drops the pending values.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If

            If Comando = 2 Then
                If TbNFEntrada.State = 1 Then TbNFEntrada.Close()
            End If

            Call Type_Cast(Me)

            Call Formata_Campos()

            Call Controla_Botoes(1)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Any total box whose text is not numeric is set to 0 first, so the Format calls below always
    ''' receive a number-like value. ed_NrItens gets a default but is not formatted, so the item
    ''' count keeps its plain form.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            'RETORNA MENSAGENS ZERO QUANDO OS CAMPOS ESTÃO VAZIOS
            If Not IsNumeric(ed_NrItens.Text) Then ed_NrItens.Text = 0
            If Not IsNumeric(ed_VlTotalNF.Text) Then ed_VlTotalNF.Text = 0
            If Not IsNumeric(ed_VlDesconto_Itens.Text) Then ed_VlDesconto_Itens.Text = 0
            If Not IsNumeric(ed_VlAcrescimo_Itens.Text) Then ed_VlAcrescimo_Itens.Text = 0
            If Not IsNumeric(ed_VlProdutos.Text) Then ed_VlProdutos.Text = 0
            If Not IsNumeric(txt_VlDesconto.Text) Then txt_VlDesconto.Text = 0
            If Not IsNumeric(txt_VlAcrescimo.Text) Then txt_VlAcrescimo.Text = 0
            If Not IsNumeric(ed_VlTotal_Descontos.Text) Then ed_VlTotal_Descontos.Text = 0
            If Not IsNumeric(ed_VlTotal_Acrescimo.Text) Then ed_VlTotal_Acrescimo.Text = 0

            ' "Standard" is the named format with thousands separators and two decimals. The
            ' separators follow the current culture, which is why other code in this form compares
            ' against "0,00".
            ed_VlTotalNF.Text = Format(ed_VlTotalNF.Text, "Standard")
            ed_VlDesconto_Itens.Text = Format(ed_VlDesconto_Itens.Text, "Standard")
            ed_VlAcrescimo_Itens.Text = Format(ed_VlAcrescimo_Itens.Text, "Standard")
            ed_VlProdutos.Text = Format(ed_VlProdutos.Text, "Standard")
            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_VlAcrescimo.Text = Format(txt_VlAcrescimo.Text, "Standard")
            ed_VlTotal_Descontos.Text = Format(ed_VlTotal_Descontos.Text, "Standard")
            ed_VlTotal_Acrescimo.Text = Format(ed_VlTotal_Acrescimo.Text, "Standard")

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Carrega_Totais_NF()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais da Nota Fiscal."
            Application.DoEvents()

            Call Loading_Inicia()

            Dim Select_Str As String
            Dim TbNFEntrada_Parc_Aux As Recordset

            ' The alias points to the same TbNFEntrada_Total object. It is used only to close that
            ' recordset before Abrir_RecordSet reopens it, and it is released afterwards.
            TbNFEntrada_Parc_Aux = TbNFEntrada_Total
            If TbNFEntrada_Parc_Aux.State = 1 Then TbNFEntrada_Parc_Aux.Close()

            ' ISNULL turns missing columns into 0, so the CDbl conversions below never see DBNull.
            ' An empty lbl_Cod makes the WHERE clause invalid, and that error ends in the Catch.
            Select_Str = "SELECT ISNULL(NR_ITENS, 0) AS NR_ITENS, ISNULL(VL_DESCONTO, 0) AS VL_DESCONTO, " & _
                         "ISNULL(VL_DESCONTO_ITEM, 0) AS VL_DESCONTO_ITEM, ISNULL(VL_TOTAL, 0) AS VL_TOTAL, " & _
                         "ISNULL(VL_ACRESCIMO, 0) AS VL_ACRESCIMO, ISNULL(VL_ACRESCIMO_ITEM, 0) AS VL_ACRESCIMO_ITEM " & _
                         "FROM DBO.TBL_PDV_PRE_VENDA WHERE (CD_PRE_VENDA = " & lbl_Cod.Text & ")"

            Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbNFEntrada_Total, Select_Str)
            Select_Str = String.Empty
            TbNFEntrada_Parc_Aux = Nothing

            With TbNFEntrada_Total
                ' Requery runs the query again so the values come from the database's current
                ' state.
                .Requery()

                ' These two form-level fields keep the raw item discount and surcharge for code
                ' outside this method.
                Vl_Desconto_Itens = .Fields("VL_DESCONTO_ITEM").Value
                Vl_Acrescimo_Itens = .Fields("VL_ACRESCIMO_ITEM").Value
                ed_NrItens.Text = .Fields("NR_ITENS").Value
                ed_VlProdutos.Text = .Fields("VL_TOTAL").Value
                ed_VlDesconto_Itens.Text = CDbl(.Fields("VL_DESCONTO_ITEM").Value)
                ' The discount and surcharge totals add the header value to the sum over items.
                ' For example, header discount 5 plus item discount 2 shows 7.
                ed_VlTotal_Descontos.Text = CDbl(.Fields("VL_DESCONTO").Value) + CDbl(.Fields("VL_DESCONTO_ITEM").Value)
                ed_VlAcrescimo_Itens.Text = CDbl(.Fields("VL_ACRESCIMO_ITEM").Value)
                ed_VlTotal_Acrescimo.Text = CDbl(.Fields("VL_ACRESCIMO").Value) + CDbl(.Fields("VL_ACRESCIMO_ITEM").Value)
                ' Net total = products − header discount − item discount + header surcharge + item
                ' surcharge. For example, 100 − 5 − 2 + 0 + 3 = 96.
                ed_VlTotalNF.Text = CDbl(.Fields("VL_TOTAL").Value) - CDbl(.Fields("VL_DESCONTO").Value) - CDbl(.Fields("VL_DESCONTO_ITEM").Value) + CDbl(.Fields("VL_ACRESCIMO").Value) + CDbl(.Fields("VL_ACRESCIMO_ITEM").Value)

            End With

            ' The boxes above hold unformatted numbers until this call applies the Standard
            ' format.
            Call Formata_Campos()

            Call Loading_Fim()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' An empty code and a non-numeric code both show the same required-field error and clear
    ''' lbl_Vendedor.
    ''' </summary>
    Private Sub Get_Dados_Vendedor()
        Try
            If txt_Vendedor.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
                lbl_Vendedor.Text = ""
                Exit Sub
            End If

            ' The location is cleared before the lookup, so any failed or invalid lookup leaves it
            ' empty instead of keeping the previous salesperson's value.
            Cd_Almoxarifado = ""
            If IsNumeric(txt_Vendedor.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()

                Dim TbAuxiliar As New Recordset
                Dim Select_Str As String

                With TbAuxiliar
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Only entities flagged as salespeople match. Wrapping DS_FILIAIS_ACESSO in
                    ' semicolons lets one LIKE find the branch anywhere in a list. For example,
                    ' "01;02" becomes ";01;02;", which matches '%;02;%' for branch 02. A null list
                    ' allows every branch.
                    Select_Str = "SELECT CD_ALMOXARIFADO" & _
                                 " FROM DBO.TBL_ENTIDADES" & _
                                 " WHERE CD_ENTIDADE = " & txt_Vendedor.Text & " AND X_VENDEDOR = 1 AND (DS_FILIAIS_ACESSO IS NULL OR DS_FILIAIS_ACESSO = '" & Codigo_Filial & "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" & Codigo_Filial & ";%')"

                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbAuxiliar, Select_Str)
                    Select_Str = String.Empty

                    ' The client-side cursor set above makes RecordCount the real row count, so
                    ' this branch tells a match from no match.
                    If .RecordCount > 0 Then
                        ' A null or non-numeric location keeps the empty value set before the
                        ' query. On a match the error message is cleared, but lbl_Vendedor is not
                        ' set here.
                        If IsNumeric(.Fields("CD_ALMOXARIFADO").Value) Then Cd_Almoxarifado = .Fields("CD_ALMOXARIFADO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                    Else
                        lbl_Vendedor.Text = ""
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Vendedor Não Encontrado.")
                    End If

                    ' The local recordset is closed and released on every path that reaches this
                    ' point.
                    .Close()

                    TbAuxiliar = Nothing

                End With

            Else
                lbl_Vendedor.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
