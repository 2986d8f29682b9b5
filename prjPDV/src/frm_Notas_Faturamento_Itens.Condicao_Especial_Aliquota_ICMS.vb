' Fills the pricing and tax fields of an invoice item from database rules for the client chosen on
' frm_Notas_Faturamento. Get_Condicao_Especial looks up a special payment condition for the client
' and applies its price and discount, trying the product first, then the product's subgroup, then
' the client's general rule. Get_Aliquota_ICMS first calls Bloqueia_Aliquota_ICMS, which enables
' or disables the ICMS and ST fields from the CME, then fills in the ICMS rate and ST margin and
' finally applies the user's permissions. These methods share the form's text fields, the parent
' form's client, payment and launch fields, and module values such as Ds_UF_Entidade and
' Ds_UF_Filial. Any exception goes to Trata_Erros, and fields already written stay as they are.
Imports prj_PDV.Variaveis
Imports prj_PDV.Funcoes
Imports prj_PDV.Procedures
Imports System
Imports System.Reflection

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

#Region "Campos_Condigurações"
#End Region

#Region "Alterar_Campos_Condicao_Especial"
    ''' <summary>
    ''' The payment form is found first, and then the rules are tried from most to least specific.
    ''' The first level with a row sets the unit price, discount percent, discount value and the
    ''' special-discount label.
    ''' </summary>
    Private Sub Get_Condicao_Especial()
        Try
            ' The product code goes into the SQL text unquoted below, so a non-numeric code ends
            ' the method before any query runs.
            If IsNumeric(txt_Produto.Text) = False Then Exit Sub

            Dim Cd_Forma_Pagamento As String = ""

            st_Status.Text = "Aguarde... Pesquisando Condições Especiais - Fr. Pagto Geral."
            Application.DoEvents()
            ' If the client has a condition marked general, its payment form is used whatever
            ' payment form the invoice has.
            Cd_Forma_Pagamento = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "CD_FORMA_PAGAMENTO", "SEL_ENTIDADES_CONDICOES_ESPECIAIS", "CD_ENTIDADE = " & Valor_Numerico_Sql(frm_Notas_Faturamento.txt_Cliente.Text) & " AND X_GERAL_CONDICAO_ESPECIAL = 1", "", "", False)

            If IsNumeric(Cd_Forma_Pagamento) = False Then
                st_Status.Text = "Aguarde... Pesquisando se Cliente Possui Condições Especiais."
                Application.DoEvents()
                ' This fallback only finds a row when the client has a condition for the invoice's
                ' current payment form, and it then returns that same code.
                Cd_Forma_Pagamento = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "CD_FORMA_PAGAMENTO", "TBL_ENTIDADES_CONDICOES_ESPECIAIS", "(CD_ENTIDADE = " & Valor_Numerico_Sql(frm_Notas_Faturamento.txt_Cliente.Text) & ") AND (CD_FORMA_PAGAMENTO = " & Valor_Numerico_Sql(frm_Notas_Faturamento.txt_FrPagto.Text) & ")", "", "", False)
            End If

            ' With no condition at either level, no field changes and Formata_Campos is not
            ' called.
            If IsNumeric(Cd_Forma_Pagamento) = False Then Exit Sub

            st_Status.Text = "Aguarde... Condições Especiais Produto."
            Application.DoEvents()

            Dim rst As New ADODB.Recordset
            Try
            With rst
                Dim Ds_Sql As String

                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' This is the most specific level, a rule for this exact product under the chosen
                ' payment form.
                Ds_Sql = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & Valor_Numerico_Sql(frm_Notas_Faturamento.txt_Cliente.Text) & ") AND (CD_FORMA_PAGAMENTO = " & Cd_Forma_Pagamento & ") AND (CD_MATERIAL = " & txt_Produto.Text & ")"
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, rst, Ds_Sql)
                Ds_Sql = String.Empty

                ' Only the first row returned is read at each level.
                If .RecordCount > 0 Then
                    ' A VL_VENDA of zero or less keeps the current unit price, so a rule can give
                    ' a discount without changing the price.
                    If CDbl(.Fields("VL_VENDA").Value) > 0 Then
                        txt_VlUnitario.Text = .Fields("VL_VENDA").Value
                    End If

                    txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                    ' The unit price read here may be the one just overwritten. For example, price
                    ' 10, quantity 3 and discount 5 give 10 × 3 × 5 / 100 = 1.5.
                    txt_VlDesconto.Text = (CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(.Fields("PR_DESCONTO").Value)) / 100
                    lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value
                Else
                    Dim Cd_Subgrupo As String

                    st_Status.Text = "Aguarde... Pesquisando SubGrupo - Condições Especiais."
                    Application.DoEvents()
                    Cd_Subgrupo = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

                    If IsNumeric(Cd_Subgrupo) Then
                        If .State = 1 Then .Close()

                        Ds_Sql = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & Valor_Numerico_Sql(frm_Notas_Faturamento.txt_Cliente.Text) & ") AND (CD_FORMA_PAGAMENTO = " & Cd_Forma_Pagamento & ") AND (CD_SUBGRUPO = " & Cd_Subgrupo & ")"
                        Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, rst, Ds_Sql)
                        Ds_Sql = String.Empty
                    End If
                        ' When the subgroup is not numeric the recordset is not reopened, so the
                        ' IsNumeric test must come first. It sends that case straight to the
                        ' general rule instead of reading the old product query's count.
                        If IsNumeric(Cd_Subgrupo) AndAlso .RecordCount > 0 Then
                            If CDbl(.Fields("VL_VENDA").Value) > 0 Then
                                txt_VlUnitario.Text = .Fields("VL_VENDA").Value
                            End If

                            txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                            txt_VlDesconto.Text = (CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(.Fields("PR_DESCONTO").Value)) / 100
                            lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value
                        Else
                            If .State = 1 Then .Close()

                            ' The general rule has neither subgroup nor material set. If none
                            ' exists the fields stay as they were, but Formata_Campos still runs.
                            Ds_Sql = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & Valor_Numerico_Sql(frm_Notas_Faturamento.txt_Cliente.Text) & ") AND (CD_FORMA_PAGAMENTO = " & Cd_Forma_Pagamento & ") AND (CD_SUBGRUPO IS NULL AND CD_MATERIAL IS NULL)"
                            Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, rst, Ds_Sql)
                            If .RecordCount > 0 Then
                                If CDbl(.Fields("VL_VENDA").Value) > 0 Then
                                    txt_VlUnitario.Text = .Fields("VL_VENDA").Value
                                End If

                                txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                                txt_VlDesconto.Text = (CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(.Fields("PR_DESCONTO").Value)) / 100
                                lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value
                            End If
                        End If
                End If

                .Close()
            End With
            Finally
                ' The Finally block closes the recordset even when an exception is on its way to
                ' the outer Catch.
                If rst.State = 1 Then rst.Close()
            End Try

            rst = Nothing

            Formata_Campos()
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Outros"
    ''' <summary>
    ''' Turns a client code into text for use in SQL. For example "42" gives "42" and "abc" gives
    ''' "NULL".
    ''' </summary>
    Private Function Valor_Numerico_Sql(ByVal Ds_Valor As String) As String
        ' CLng rounds a decimal entry, so "12.6" becomes 13, and it throws on a value outside
        ' Long. Invariant culture writes plain digits with no group separators.
        If IsNumeric(Ds_Valor) Then Return CLng(Ds_Valor).ToString(System.Globalization.CultureInfo.InvariantCulture)
        ' "NULL" builds a condition such as "CD_ENTIDADE = NULL". Under standard SQL null
        ' comparison that matches no row, so lookups simply find nothing.
        Return "NULL"
    End Function

    ''' <summary>
    ''' Only sets which ICMS and ST fields are editable from the CME and the client's IE, and zeroes
    ''' the ST fields when ST does not apply. The ICMS rate text is left untouched.
    ''' </summary>
    Private Sub Bloqueia_Aliquota_ICMS()
        Try
            If IsNumeric(txt_CME.Text) = False Then Exit Sub
            Dim X_Contribuinte_ICMS As Long = 0

            st_Status.Text = "Aguarde... Pesquisando Inscrição Estadual da Entidade."
            Application.DoEvents()
            ' Only the exact text "ISENTO" makes the client a non-contributor. A missing client or
            ' empty IE counts as a contributor here, while Get_Aliquota_ICMS treats a missing
            ' client as exempt.
            If Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Valor_Numerico_Sql(frm_Notas_Faturamento.txt_Cliente.Text), "", "", False) = "ISENTO" Then
                X_Contribuinte_ICMS = 0
            Else
                X_Contribuinte_ICMS = 1
            End If

            Dim X_Calcula_ICMS As Boolean = False

            'Aqui verifica se Calcula ICMS
            If X_Contribuinte_ICMS = 1 Then
                ' The text returned is converted implicitly to Boolean. Text that cannot convert
                ' throws and lands in the Catch block.
                X_Calcula_ICMS = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "X_ICMS_CONTRIBUINTE", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)
            Else
                X_Calcula_ICMS = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "X_ICMS_NAO_CONTRIBUINTE", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)
            End If
            If X_Calcula_ICMS = False Then
                txt_Aliquota_ICMS.Enabled = False
                lab_Aliquota_ICMS.Enabled = False
            Else
                txt_Aliquota_ICMS.Enabled = True
                lab_Aliquota_ICMS.Enabled = True
            End If

            st_Status.Text = "Aguarde... Verificando se Calcula ICMS ST."
            Application.DoEvents()
            ' When the CME has no ST, both ST values are reset to "0" as well as disabled, so no
            ' earlier margin survives.
            If CBool(Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "X_SITTRIBUTARIA", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)) = False Then
                txt_AliquotaICMS_ST.Text = "0"
                txt_AliquotaICMS_ST.Enabled = False
                lab_AliquotaICMS_ST.Enabled = False
                txt_PrMargem_ST.Text = "0"
                txt_PrMargem_ST.Enabled = False
                lab_PrMargem_ST.Enabled = False
            Else
                txt_AliquotaICMS_ST.Enabled = True
                lab_AliquotaICMS_ST.Enabled = True
                txt_PrMargem_ST.Enabled = True
                lab_PrMargem_ST.Enabled = True
            End If

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the ICMS rate, the ST margin and which tax fields are editable for the current product,
    ''' CME and client. Each lookup falls back to a broader source when the narrower one gives zero
    ''' or less.
    ''' </summary>
    Private Sub Get_Aliquota_ICMS()
        Try
            If IsNumeric(txt_Produto.Text) = False Then Exit Sub
            If IsNumeric(txt_CME.Text) = False Then Exit Sub

            ' Bloqueia_Aliquota_ICMS sets the enabled states from the same CME first. This method
            ' then decides them again and applies user permissions at the end, so the last step
            ' wins.
            Bloqueia_Aliquota_ICMS()

            Dim X_Contribuinte_ICMS As Long = 0
            Dim Ds_IE As String = ""
            Dim X_Calcula_ICMS As Boolean

            st_Status.Text = "Aguarde... Pesquisando Inscrição Estadual da Entidade."
            Application.DoEvents()
            Dim Ds_Sql As String = ""

            Dim Rst As New ADODB.Recordset
            Dim Cd_Tributacao As Long

            st_Status.Text = "Aguarde... Pesquisando Dados da Entidade."
            Application.DoEvents()
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' One query reads both the IE and CD_TRIBUTACAO. Cd_Tributacao is used later only
                ' to choose between the simples and normal ST margins.
                Ds_Sql = "SELECT NR_IE, CD_TRIBUTACAO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & Valor_Numerico_Sql(frm_Notas_Faturamento.txt_Cliente.Text)
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, Rst, Ds_Sql)
                Ds_Sql = String.Empty

                ' With no client row the client is treated as exempt, and Cd_Tributacao stays 0,
                ' which selects the normal margin later.
                If .RecordCount > 0 Then
                    Ds_IE = .Fields("NR_IE").Value
                    Cd_Tributacao = .Fields("CD_TRIBUTACAO").Value
                Else
                    Ds_IE = "ISENTO"
                End If

                .Close()
            End With

            Rst = Nothing

            If Ds_IE = "ISENTO" Then
                X_Contribuinte_ICMS = 0
            Else
                X_Contribuinte_ICMS = 1
            End If

            'Aqui verifica se Calcula ICMS
            X_Calcula_ICMS = False
            If X_Contribuinte_ICMS = 1 Then
                X_Calcula_ICMS = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "X_ICMS_CONTRIBUINTE", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)
            Else
                X_Calcula_ICMS = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "X_ICMS_NAO_CONTRIBUINTE", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)
            End If
            ' When the CME says ICMS is not calculated for this kind of client, the rate is forced
            ' to 0 as well as disabled.
            If X_Calcula_ICMS = False Then
                txt_Aliquota_ICMS.Enabled = False
                lab_Aliquota_ICMS.Enabled = False
                txt_Aliquota_ICMS.Text = 0
            Else
                txt_Aliquota_ICMS.Enabled = True
                lab_Aliquota_ICMS.Enabled = True

                ' Same UF for client and branch: the material's own in-state rate is tried first.
                If Ds_UF_Entidade = Ds_UF_Filial Then
                    st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Material."
                    Application.DoEvents()
                    txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "AL_ICMS_DENTRO_UF", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

                    ' CDbl throws on empty text from the lookup, which ends the method in the
                    ' Catch block. A rate of zero or less falls back to the branch's in-state rate
                    ' for this launch.
                    If CDbl(txt_Aliquota_ICMS.Text) <= 0 Then
                        If Ds_UF_Entidade = Ds_UF_Filial Then
                            st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                            Application.DoEvents()
                            txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_FILIAL_NOTA_FATURAMENTO", "CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text, "", "", False)
                        Else
                            st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                            Application.DoEvents()
                            If X_Contribuinte_ICMS = 1 Then
                                txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO", "CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text, "", "", False)
                            Else
                                txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO", "CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text, "", "", False)
                            End If

                        End If
                    End If
                Else
                    ' Different UFs: the rate already in the field is kept when it is positive.
                    ' For example, an earlier 12 stays 12, and only zero or less triggers a
                    ' lookup.
                    If CDbl(txt_Aliquota_ICMS.Text) <= 0 Then
                        If Ds_UF_Entidade = Ds_UF_Filial Then
                            st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                            Application.DoEvents()
                            txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_FILIAL_NOTA_FATURAMENTO", "CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text, "", "", False)
                        Else
                            st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                            Application.DoEvents()
                            ' A contributor gets AL_ICMS_FORA from the client-UF view, and a
                            ' non-contributor gets AL_ICMS_DENTRO from the same view.
                            If X_Contribuinte_ICMS = 1 Then
                                txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO", "CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text, "", "", False)
                            Else
                                txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO", "CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text, "", "", False)
                            End If

                        End If
                    End If
                End If

                ' For a same-UF sale, a numeric result from Get_ICMS_Detalhamento_Empresa_Filial
                ' replaces whatever rate was chosen above. Any other result leaves the rate as it
                ' is.
                If Ds_UF_Entidade = Ds_UF_Filial Then
                    Dim Aliquota_ICMS_DF As String

                    Aliquota_ICMS_DF = Get_ICMS_Detalhamento_Empresa_Filial(txt_Produto.Text)

                    If IsNumeric(Aliquota_ICMS_DF) Then
                        txt_Aliquota_ICMS.Text = Aliquota_ICMS_DF
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Verificando se Calcula ICMS ST."
            Application.DoEvents()
            ' ST off disables both ST fields and zeroes them, as Bloqueia_Aliquota_ICMS already
            ' did.
            If CBool(Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "X_SITTRIBUTARIA", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)) = False Then
                txt_AliquotaICMS_ST.Enabled = False
                lab_AliquotaICMS_ST.Enabled = False
                txt_AliquotaICMS_ST.Text = 0
                txt_PrMargem_ST.Enabled = False
                lab_PrMargem_ST.Enabled = False
                txt_PrMargem_ST.Text = 0
            Else
                'Verifica no PDV Configuração Qual forma de Buscar Margem de Valor Tributada 
                If Nr_Metodo_Calculo_ST = 1 Then
                    'Verifica qual BASE utilizar
                    If Nr_Metodo_Calculo_ST_Base = 1 Then
                        ' Margin choice: a client with CD_TRIBUTACAO 4 in the branch's own UF gets
                        ' the material's simples margin, and every other case gets the normal
                        ' margin.
                        If Cd_Tributacao = 4 Then
                            If Ds_UF_Entidade = Ds_UF_Filial Then
                                st_Status.Text = "Aguarde... Pesquisando Margem ST Simples."
                                Application.DoEvents()
                                txt_PrMargem_ST.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
                            Else
                                st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                                Application.DoEvents()
                                txt_PrMargem_ST.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "NR_MARGEM_SITUACAO_TRIBUTARIA", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
                            End If
                        Else
                            st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                            Application.DoEvents()
                            txt_PrMargem_ST.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "NR_MARGEM_SITUACAO_TRIBUTARIA", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
                        End If
                    Else
                        ' This branch makes the same choice as the one above, so in practice only
                        ' Nr_Metodo_Calculo_ST decides the source of the margin.
                        If Nr_Metodo_Calculo_ST_Base <> 1 Then
                            If Cd_Tributacao = 4 Then
                                If Ds_UF_Entidade = Ds_UF_Filial Then
                                    st_Status.Text = "Aguarde... Pesquisando Margem ST Simples."
                                    Application.DoEvents()
                                    txt_PrMargem_ST.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
                                Else
                                    st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                                    Application.DoEvents()
                                    txt_PrMargem_ST.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "NR_MARGEM_SITUACAO_TRIBUTARIA", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
                                End If
                            Else
                                st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                                Application.DoEvents()
                                txt_PrMargem_ST.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "NR_MARGEM_SITUACAO_TRIBUTARIA", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
                            End If
                        End If

                    End If
                Else
                    st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                    Application.DoEvents()
                    ' The other method reads a margin per state for the client's UF. Quotes are
                    ' doubled so the UF stays inside the literal, for example DS_UF = 'SP'.
                    txt_PrMargem_ST.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "NR_MARGEM_SITUACAO_TRIBUTARIA", "SEL_MATERIAIS_MARGEM_ST_ESTADOS", "CD_MATERIAL = " & txt_Produto.Text & " AND DS_UF = '" & Replace(Ds_UF_Entidade, "'", "''") & "'", "", "", False)
                End If
            End If

            ' Formatting runs before the permission step, so formatting never depends on which
            ' fields are enabled.
            Formata_Campos()

            ' For a logged-in user the permission flags decide editability last. With
            ' Codigo_Usuario 0 the CME-based states set above remain.
            If Codigo_Usuario <> 0 Then
                If X_Altera_CME Then
                    lkb_CME.Enabled = True
                Else
                    lkb_CME.Enabled = False
                End If
                If X_Altera_CME Then
                    txt_CME.Enabled = True
                Else
                    txt_CME.Enabled = False
                End If
                If X_Altera_CME Then
                    btn_CME.Enabled = True
                Else
                    btn_CME.Enabled = False
                End If
                ' X_Altera_ICMS overrides the CME decision, so the rate field can be editable even
                ' after the rate was forced to 0, or locked while ICMS is calculated.
                If X_Altera_ICMS Then
                    txt_Aliquota_ICMS.Enabled = True
                Else
                    txt_Aliquota_ICMS.Enabled = False
                End If
                If X_Altera_ICMS Then
                    lab_Aliquota_ICMS.Enabled = True
                Else
                    lab_Aliquota_ICMS.Enabled = False
                End If
            End If

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
