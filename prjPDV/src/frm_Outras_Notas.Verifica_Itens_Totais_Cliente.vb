' Reads and fills the nota fiscal form's header. It tests whether the nota has a positive total,
' reloads the nota's totals as sums over its rows in TBL_NOTAS_EMITIDAS, looks for an earlier
' entry with the same entity and document number, and fills default billing, freight and carrier
' fields when an entity is chosen. Each query is built by joining form text into SQL and opened
' through Abrir_RecordSet, and every method sends exceptions to Trata_Erros. Progress is shown in
' frm_Principal's status bar, with DoEvents letting it repaint. The totals method reuses the
' form-level TbNotaEmitida_Total recordset, while the other methods open local recordsets on
' cnBanco and close them before leaving.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "Funções"
    'Privates
    Private Function Verifica_Itens() As Boolean
        Try
            ' The text is compared to 0 by implicit numeric conversion, so "0" or "-3" gives True
            ' and "150" gives False. Text that cannot be converted, such as an empty box, throws.
            ' The Catch then reports it and the function falls through with its default result,
            ' False.
            If ed_VlTotalNF.Text <= 0 Then
                Verifica_Itens = True
            Else
                Verifica_Itens = False
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Recomputes every total box from the database rather than adding to what is already shown, so
    ''' the boxes match the stored rows for the nota in lbl_Cod.
    ''' </summary>
    Private Sub Carrega_Totais_NF()
        Try
            Dim SQL As String = ""
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais da Nota Fiscal."
            Application.DoEvents()
            Call Procedures.Loading_Inicia()
            ' The shared recordset may still be open from an earlier call, and State 1 is ADO's
            ' open state. Closing it first lets Abrir_RecordSet reopen it with the new SQL.
            With TbNotaEmitida_Total
                If .State = 1 Then .Close()
            End With
            ' A SUM with no GROUP BY always yields one row, and ISNULL turns the sums into 0 when
            ' the nota has no rows yet. The reads below therefore always find a row and never get
            ' DBNull. VL_PRODUTOS is aliased VL_MATERIAIS, which is the name read for the products
            ' box.
            SQL = "SELECT ISNULL(SUM(NR_ITENS),0) AS NR_ITENS, " &
                "ISNULL(SUM(VL_ICMS_TOTAL_NF),0) AS VL_ICMS_TOTAL_NF, " &
                "ISNULL(SUM(VL_OUTRAS_ADICAO), 0) AS VL_OUTRAS_ADICAO, " &
                "ISNULL(SUM(VL_PIS_TOTAL_NF),0) AS VL_PIS_TOTAL_NF, " &
                "ISNULL(SUM(VL_COFINS_TOTAL_NF),0) AS VL_COFINS_TOTAL_NF, " &
                "ISNULL(SUM(VL_II_TOTAL_NF),0) AS VL_II_TOTAL_NF, ISNULL(SUM(VL_DESCONTO_ITENS),0) AS VL_DESCONTO_ITENS, ISNULL(SUM(VL_PRE_EMPREGO),0) AS VL_PRE_EMPREGO, ISNULL(SUM(VL_ROYALTIE),0) AS VL_ROYALTIE, ISNULL(SUM(VL_II),0) AS VL_II, ISNULL(SUM(VL_PRODUTOS),0) AS VL_MATERIAIS, " &
                " ISNULL(SUM(VL_FUNRURAL),0) AS VL_FUNRURAL, ISNULL(SUM(VL_BASE_ICMS),0) AS VL_BASE_ICMS, ISNULL(SUM(VL_BASE_ICMS_SUBST),0) AS VL_BASE_ICMS_SUBST, ISNULL(SUM(VL_ICMS),0) AS VL_ICMS, ISNULL(SUM(VL_IPI),0) AS VL_IPI, " &
                "ISNULL(SUM(VL_ICMS_SUBST),0)  AS VL_ICMS_SUBST, ISNULL(SUM(VL_TOTAL),0) AS VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE (CD_NOTA = " & lbl_Cod.Text & ")"
            ' A non-numeric lbl_Cod makes this query fail, and the Catch reports it with all boxes
            ' left unchanged.
            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida_Total, SQL)
            SQL = String.Empty
            With TbNotaEmitida_Total
                .Requery()
                ed_VlBase_ICMS.Text = !VL_BASE_ICMS.Value
                ed_VlBase_ICMS_Subst.Text = !VL_BASE_ICMS_SUBST.Value
                ed_VlICMS.Text = !Vl_ICMS.Value
                ed_VlICMS_Subst.Text = !Vl_ICMS_SUBST.Value
                ed_VlIPI.Text = !Vl_IPI.Value
                ed_VlProdutos.Text = !VL_MATERIAIS.Value
                ed_VlTotalNF.Text = !VL_TOTAL.Value
                ed_NrItens.Text = !NR_ITENS.Value
                ed_VlFunrural.Text = !VL_FUNRURAL.Value
                ed_VlRoyaltie.Text = !VL_ROYALTIE.Value
                ' The total discount is the items' summed discount plus the header discount box,
                ' for example 12.50 + 5 = 17.50. CDbl throws on an empty header box, and in that
                ' case this box and every assignment after it keep their old values.
                ed_VlTotal_Descontos.Text = CDbl(!VL_DESCONTO_ITENS.Value) + CDbl(txt_VlDesconto.Text)
                ed_VlII.Text = !VL_II.Value
                ' These five sums go into form-level variables instead of visible boxes, so they
                ' are set only when the totals are reloaded here.
                Vl_Pre_Emprego = !VL_PRE_EMPREGO.Value
                Vl_ICMS_Total_NF = !VL_ICMS_TOTAL_NF.Value
                Vl_II_Total_NF = !VL_II_TOTAL_NF.Value
                Vl_Pis_Total_NF = !VL_PIS_TOTAL_NF.Value
                Vl_Cofins_Total_NF = !VL_COFINS_TOTAL_NF.Value
                Vl_Outras_Adicoes = !VL_OUTRAS_ADICAO.Value
            End With
            ' Runs after every box has its new value, so the formatting step works on the fresh
            ' totals.
            Call Formata_Campos()
            Call Procedures.Loading_Fim()
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Warns when the same entity already has an entry with the same document number, and offers to
    ''' open it. It does nothing unless both the entity code and the document number are numeric.
    ''' </summary>
    Private Sub Verif_Duplicidade()
        Try

            '=================================================================================================
            '== VERIFICA SE JÁ EXISTE LANÇAMENTO IGUAL
            '=================================================================================================
            If Not IsNumeric(txt_Entidade.Text) Or Not IsNumeric(ed_Documento.Text) Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Verificando Duplicidade."
            Application.DoEvents()
            Dim TbNotaEmitida_Dup As New ADODB.Recordset
            Dim SQL As String
            ' A client-side cursor makes RecordCount give the real number of rows. The test at the
            ' next With depends on that count.
            With TbNotaEmitida_Dup
                .ActiveConnection = cnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' The entity code is compared as a number, while NR_DOCUMENTO is compared as quoted
            ' text, so "0123" and "123" are different documents here.
            SQL = "SELECT CD_NOTA FROM DBO.TBL_NOTAS_EMITIDAS WHERE (CD_FORNECEDOR = " & txt_Entidade.Text & ") AND (NR_DOCUMENTO = '" & ed_Documento.Text & "')"
            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida_Dup, SQL)
            SQL = String.Empty
            With TbNotaEmitida_Dup
                ' Any match counts as a duplicate, including the nota now being edited when it was
                ' saved earlier.
                If .RecordCount > 0 Then
                    If MsgBox("REGISTRO DUPLICADO." & vbCr & "Deseja Visualizar o Lançamento?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        Application.DoEvents()
                        If txt_Codigo.Enabled Then txt_Codigo.Focus()
                        ' With several matches, only the first row's CD_NOTA is loaded. It is put
                        ' in Codigo_Pesquisado before Localizar runs.
                        Codigo_Pesquisado = !CD_NOTA.Value
                        Call Localizar()
                    End If
                Else
                    ' The no-match path closes the recordset and resets the status itself because
                    ' it leaves early. Both paths close the recordset.
                    .Close()
                    TbNotaEmitida_Dup = Nothing
                    frm_Principal.st_Status.Text = "Pronto."
                    Exit Sub
                End If
                .Close()
                TbNotaEmitida_Dup = Nothing
            End With
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the header from the client's defaults in a fixed order. Client data is read first,
    ''' then entity configurations override it, then the payment method and wallet are checked
    ''' against the entity, and the delivery address comes last.
    ''' </summary>
    Private Sub Get_Dados_Padrao_Cliente()
        Try

            '=================================================================================================
            '== PEGA DADOS PADRÃO DO CLIENTE
            '=================================================================================================
            If Not IsNumeric(txt_Entidade.Text) Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Buscando Dados Padrão."
            Application.DoEvents()
            Dim TbNFEntrada_Cliente As New ADODB.Recordset
            Dim SQL As String
            With TbNFEntrada_Cliente
                .ActiveConnection = cnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            SQL = "SELECT CD_FRETE, CD_CARTEIRA, DS_CARTEIRA, DS_OBS_NF, DS_OBS, CD_FORMA_PAGAMENTO, " &
                  "DS_FORMA_PAGAMENTO, CD_TRANSPORTADOR, CD_TRANSPORTADOR_REDESPACHO, DS_OBS FROM DBO.SEL_CLIENTES " &
                  "WHERE CD_ENTIDADE  = " & txt_Entidade.Text
            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbNFEntrada_Cliente, SQL)
            SQL = String.Empty
            With TbNFEntrada_Cliente
                If .RecordCount > 0 Then
                    ' DS_OBS_NF goes into the observation box, while DS_OBS is only shown to the
                    ' user as a message box each time the client is chosen.
                    If Not IsDBNull(!DS_OBS_NF.Value) Then txt_OBS.Text = !DS_OBS_NF.Value
                    If Not IsDBNull(!DS_OBS.Value) Then
                        MsgBox(!DS_OBS.Value, vbInformation, My.Application.Info.Title)
                    End If
                    ' The two X_Buscar flags decide whether the client's wallet and payment method
                    ' are copied. When a flag is off, neither the code nor its description is
                    ' touched.
                    If X_Buscar_Carteira Then
                        If IsNumeric(!CD_CARTEIRA.Value) Then
                            txt_Carteira.Text = !CD_CARTEIRA.Value
                            ' Calling Provider_Erro with an empty message clears any error mark
                            ' left on the box by an earlier entity.
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                        Else
                            txt_Carteira.Text = ""
                        End If
                    End If
                    If X_Buscar_Forma_Pagamento Then
                        If IsNumeric(!CD_FORMA_PAGAMENTO.Value) Then
                            txt_FrPagto.Text = !CD_FORMA_PAGAMENTO.Value
                            Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                        Else
                            txt_FrPagto.Text = ""
                        End If
                    End If
                    If IsNumeric(!CD_TRANSPORTADOR.Value) Then
                        txt_Transportador.Text = !CD_TRANSPORTADOR.Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
                    Else
                        txt_Transportador.Text = ""
                    End If
                    If X_Buscar_Carteira Then
                        If Not IsDBNull(!DS_CARTEIRA.Value) Then
                            lbl_Carteira.Text = !DS_CARTEIRA.Value
                        Else
                            lbl_Carteira.Text = ""
                        End If
                    End If
                    If X_Buscar_Forma_Pagamento Then
                        If Not IsDBNull(!DS_FORMA_PAGAMENTO.Value) Then
                            lbl_FrPagto.Text = !DS_FORMA_PAGAMENTO.Value
                        Else
                            lbl_FrPagto.Text = ""
                        End If
                    End If
                    If IsNumeric(!CD_FRETE.Value) Then
                        txt_Frete.Text = !CD_FRETE.Value
                    Else
                        ' A client without a numeric freight code gets freight type 1.
                        txt_Frete.Text = 1
                    End If
                    txt_DescCampo = ""
                    frm_Principal.st_Status.Text = "Definindo Tipo de Frete."
                    ' Calls the freight box's Validating handler directly with a fresh
                    ' CancelEventArgs, running the same checks as when the user leaves that box.
                    Call txt_Frete_Validating(Me, New CancelEventArgs)
                    If IsNumeric(txt_Transportador.Text) Then
                        Dim TbAux As New ADODB.Recordset
                        With TbAux
                            .ActiveConnection = cnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                            ' Looks up the carrier's name by the code taken from the client row.
                            ' X_TRANSPORTADOR = 1 limits the match to entities marked as carriers,
                            ' and the EOF test clears the label when there is no such entity.
                            SQL = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & TbNFEntrada_Cliente!CD_TRANSPORTADOR.Value & ") AND (X_TRANSPORTADOR = 1)"
                            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbAux, SQL)
                            SQL = String.Empty
                            If Not .EOF AndAlso Not IsDBNull(!DS_ENTIDADE.Value) Then
                                lbl_Transportador.Text = !DS_ENTIDADE.Value
                            Else
                                lbl_Transportador.Text = ""
                            End If
                            .Close()
                            TbAux = Nothing
                        End With
                    Else
                        lbl_Transportador.Text = ""
                    End If
                    ' The redispatch carrier follows the same pattern as the main carrier: copy
                    ' the code, then look up its name among entities marked as carriers.
                    If IsNumeric(!CD_TRANSPORTADOR_REDESPACHO.Value) Then
                        txt_Transportador_Redespacho.Text = !CD_TRANSPORTADOR_REDESPACHO.Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador_Redespacho, "")
                    Else
                        txt_Transportador_Redespacho.Text = ""
                    End If
                    If IsNumeric(txt_Transportador_Redespacho.Text) Then
                        Dim TbAux As New ADODB.Recordset
                        With TbAux
                            .ActiveConnection = cnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                            SQL = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & TbNFEntrada_Cliente!CD_TRANSPORTADOR_REDESPACHO.Value & ") AND (X_TRANSPORTADOR = 1)"
                            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbAux, SQL)
                            SQL = String.Empty
                            If Not IsDBNull(!DS_ENTIDADE.Value) Then
                                lbl_Transportador_Redespacho.Text = !DS_ENTIDADE.Value
                            Else
                                lbl_Transportador_Redespacho.Text = ""
                            End If
                            .Close()
                            TbAux = Nothing
                        End With
                    Else
                        lbl_Transportador_Redespacho.Text = ""
                    End If
                End If
                .Close()
                TbNFEntrada_Cliente = Nothing
            End With

            '=================================================================================================
            '== Pega Configurações Padrão da Entidade
            '=================================================================================================
            Dim Ds_Config As New DataSet
            ' This runs after the client defaults, so each numeric code here replaces the value
            ' set above. For example, client freight 2 and configuration freight 3 leave txt_Frete
            ' at 3. Codes that are empty or non-numeric keep the client's value.
            Ds_Config = Get_Configuracoes_Padrao_Entidade(txt_Entidade.Text)
            ' Both the table count and the row count are checked before row 0 is read. Only that
            ' first row is used.
            If Ds_Config.Tables.Count > 0 Then
                If Ds_Config.Tables(0).Rows.Count > 0 Then
                    If IsNumeric(Ds_Config.Tables(0).Rows(0)("CD_CARTEIRA").ToString) Then
                        txt_Carteira.Text = Ds_Config.Tables(0).Rows(0)("CD_CARTEIRA").ToString
                        lbl_Carteira.Text = Ds_Config.Tables(0).Rows(0)("DS_CARTEIRA").ToString
                    End If
                    If IsNumeric(Ds_Config.Tables(0).Rows(0)("CD_FORMA_PAGAMENTO").ToString) Then
                        txt_FrPagto.Text = Ds_Config.Tables(0).Rows(0)("CD_FORMA_PAGAMENTO").ToString
                        lbl_FrPagto.Text = Ds_Config.Tables(0).Rows(0)("DS_FORMA_PAGAMENTO").ToString
                    End If
                    If IsNumeric(Ds_Config.Tables(0).Rows(0)("CD_FRETE").ToString) Then
                        txt_Frete.Text = Ds_Config.Tables(0).Rows(0)("CD_FRETE").ToString
                        lbl_Frete.Text = Ds_Config.Tables(0).Rows(0)("DS_FRETE").ToString
                    End If
                    If IsNumeric(Ds_Config.Tables(0).Rows(0)("CD_TRANSPORTADOR").ToString) Then
                        txt_Transportador.Text = Ds_Config.Tables(0).Rows(0)("CD_TRANSPORTADOR").ToString
                        lbl_Transportador.Text = Ds_Config.Tables(0).Rows(0)("DS_TRANSPORTADOR").ToString
                    End If
                End If
            End If
            Ds_Config = Nothing
            '=================================================================================================
            '== VERIFICA SE A FORMA DE PAGAMENTO INFORMADO PERTENCE A ENTIDADE
            '=================================================================================================
            lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Entidade.Text)

            '=================================================================================================
            '== VERIFICA SE A CARTEIRA INFORMADA PERTENCE A ENTIDADE
            '=================================================================================================
            lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Entidade.Text)
            '=================================================================================================
            '== VERIFICA SE EXISTE ENDEREÇOS DIFERENTES PARA NF E ENTREGA
            '=================================================================================================
            Get_Endereco_Entrega(txt_Entidade.Text, Me)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
End Class
