' Supports the note item form with database lookups and grid upkeep: unit conversion of quantity
' and price, the branch's default vendor, loading and renumbering the note's items, grid header
' alignment, the CME code for the document type, and which ICMS fields can be edited. Five of the
' eight methods open a client-side ADO recordset on ConexaoBd.CnBanco through Abrir_RecordSet,
' copy or update values, then close it, with progress shown in st_Status and DoEvents letting it
' repaint. Three read the parent frm_Outras_Notas form, so it must already hold the document type
' and entity. Exceptions go to Trata_Erros.
Imports System.Reflection

Imports ADODB

Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

#Region "Variaveis Private"

#End Region

    ''' <summary>
    ''' Looks up the unit code in txt_Unidade_Conversao, keeps its factor in Nr_Fator_Conversao and
    ''' shows the converted quantity and unit value after the unit description.
    ''' </summary>
    Private Sub Conversao_Unidade()

        Try

            ' A non-numeric code, like an unknown one further down, resets both converted labels
            ' to 0, hides them and sets the factor to 0, so Nr_Fator_Conversao never keeps the
            ' factor of a previous unit.
            If Not IsNumeric(txt_Unidade_Conversao.Text) Then
                lbl_Unidade_Conversao.Text = ""
                lbl_NrQuantidade_Convertida.Text = 0
                lbl_VlUnitario_Convertido.Text = 0
                lbl_NrQuantidade_Convertida.Visible = False
                lbl_VlUnitario_Convertido.Visible = False
                Nr_Fator_Conversao = 0
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Verificando Unidade de Conversão."
            System.Windows.Forms.Application.DoEvents()
            Dim Rst As New Recordset
            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Dim sSql As String = "SELECT NR_FATOR_CONVERSAO, DS_UNIDADE FROM DBO.TBL_MATERIAIS_UNIDADE WHERE (CD_UNIDADE = " & txt_Unidade_Conversao.Text & ")"
            Procedures.Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, sSql)

            sSql = String.Empty
            If Rst.RecordCount > 0 Then
                Nr_Fator_Conversao = Rst.Fields("NR_FATOR_CONVERSAO").Value
                lbl_Unidade_Conversao.Text = Rst.Fields("DS_UNIDADE").Value & "  (Fator de Conversão: " & Nr_Fator_Conversao & ")"
            Else
                lbl_Unidade_Conversao.Text = ""
                lbl_NrQuantidade_Convertida.Text = 0
                lbl_VlUnitario_Convertido.Text = 0
                lbl_NrQuantidade_Convertida.Visible = False
                lbl_VlUnitario_Convertido.Visible = False
                Nr_Fator_Conversao = 0
                Rst.Close()
                Exit Sub
            End If
            Rst.Close()
            Rst = Nothing

            st_Status.Text = "Aguarde... Pesquisando Valor de Conversão."
            System.Windows.Forms.Application.DoEvents()
            ' Quantity is multiplied and unit value divided by the factor, which keeps the line
            ' total the same: quantity 10 at 60.00 with factor 12 becomes 120 at 5.00. The factor
            ' > 0 test avoids dividing by a stored 0, and the text boxes are converted implicitly,
            ' so non-numeric text raises and goes to the Catch.
            If IsNumeric(txt_Unidade_Conversao.Text) And Nr_Fator_Conversao > 0 Then
                lbl_NrQuantidade_Convertida.Text = (txt_NrQuantidade.Text * Nr_Fator_Conversao)
                lbl_VlUnitario_Convertido.Text = (txt_VlUnitario.Text / Nr_Fator_Conversao)
            End If

            Formata_Campos()

            ' The summary is appended to the description set above; for example, with labels
            ' holding 120 and 5 it reads 'CX  (Fator de Conversão: 12) Qtde Convert.: 120  Vl.
            ' Convert.: 5  '.
            lbl_Unidade_Conversao.Text &= " Qtde Convert.: " & lbl_NrQuantidade_Convertida.Text & "  Vl. Convert.: " & lbl_VlUnitario_Convertido.Text & "  "
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the vendor with the entity linked to the current branch, joining TBL_EMPRESAS_FILIAIS
    ''' to TBL_ENTIDADES for Codigo_Filial and Codigo_Empresa. Setting Text in code does not raise
    ''' Validating, so the name label is filled here directly; with no row both controls keep their
    ''' contents.
    ''' </summary>
    Private Sub Get_Vendedor_Cliente()

        Try

            Dim Rst As New Recordset
            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Dim sSql As String = "SELECT B.CD_ENTIDADE CD_VENDEDOR, B.DS_ENTIDADE DS_ENTIDADE FROM TBL_EMPRESAS_FILIAIS A INNER JOIN  TBL_ENTIDADES B ON A.CD_ENTIDADE = B.CD_ENTIDADE WHERE A.CD_FILIAL = " & Codigo_Filial & " AND A.CD_EMPRESA = " & Codigo_Empresa & ""
            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, sSql)

            sSql = String.Empty
            If Rst.RecordCount > 0 Then
                txt_Vendedor.Text = Rst.Fields("CD_VENDEDOR").Value
                lbl_Vendedor.Text = Rst.Fields("DS_ENTIDADE").Value
            End If
            Rst.Close()
            Rst = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Loads the items of the note in ed_Nota into dgv_Detalhamento, ordered by CD_ITEM; Val turns
    ''' the note text into a number, so '' becomes 0 and '15a' becomes 15.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()

        Try

            Dim MyDataSet As New DataSet
            Dim Bs As New System.Windows.Forms.BindingSource 'o Bindsource

            ' The CASE returns the cash accounting extension when CD_TIPO_PAGAMENTO is 0 and the
            ' regular one otherwise, both under the single name DS_EXTENSAO_CONTABIL that
            ' Alinha_Header aligns.
            Dim Pesquisa As String = "SELECT CD_ID, CD_NOTA, CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_CME, CD_VENDEDOR, CD_USUARIO, CD_USUARIOAT, " & _
                                     "DS_MATERIAL, DS_UNIDADE, DS_CME, DS_SITTRIBUTARIA, DS_NATUREZA, DS_CFOP, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_ICMS, AL_ICMS_SUBST, " & _
                                     "AL_ICMS_ZONA, AL_MARGEM_SUBST, AL_IPI, PR_REDUCAO, PR_COMISSAO, PR_DESCONTO, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_BASE_ICMS_ZONA, VL_ICMS, " & _
                                     "VL_ICMS_SUBST, VL_ICMS_ZONA, VL_IPI, VL_PIS, VL_COFINS, VL_COMISSAO, VL_DESCONTO_ITEM, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, CD_ID, " & _
                                     "DT_CADASTRO, DT_ATUALIZACAO, DS_LOGIN, DS_LOGINAT, DS_VENDEDOR, VL_ADUANEIRO, VL_IOF, CD_LOTE, DS_LOTE, DS_INFO_ADICIONAL_NFE, VL_ROYALTIE, DS_MOTIVO_VL_UNITARIO, " & _
                                     "AL_FUNRURAL, VL_BASE_COFINS, VL_BASE_PIS, CD_UNIDADE_CONVERSAO, NR_QUANTIDADE_CONVERTIDA, VL_UNITARIO_CONVERTIDO, DS_UNIDADE_CONVERSAO, NR_FATOR_CONVERSAO, " & _
                                     "VL_CUSTO_UNITARIO_PRE_CALCULO, X_PROMOCAO, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, CD_CONTA_GERENCIAL_SAIDA, CD_CONTA_GERENCIAL_ENTRADA, CD_CENTRO_CUSTO_VENDA, " & _
                                     "CD_CENTRO_CUSTO_COMPRA, DT_EMISSAO, CD_OPERACAO, VL_TOTAL_NF, VL_PRODUTOS, VL_SERVICOS, NR_MARGEM_ST_MATERIAL, AL_ICMS_DENTRO_UF_MATERIAL, CD_NCM, " & _
                                     "CASE WHEN CD_TIPO_PAGAMENTO = 0 THEN DS_EXTENSAO_CONTABIL_AVISTA " & _
                                     "ELSE " & _
                                     "DS_EXTENSAO_CONTABIL " & _
                                     "END AS DS_EXTENSAO_CONTABIL " & _
                                     " FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = " & Val(ed_Nota.Text) & ") ORDER BY CD_ITEM"

            st_Status.Text = "Aguarde... Pesquisando Itens."
            System.Windows.Forms.Application.DoEvents()

            Procedures.Loading_Inicia()

            ' The table name passed here must match the one looked up for the DataMember below;
            ' otherwise Tables() returns Nothing and the binding raises.
            Set_Data_Pesquisa(Pesquisa, MyDataSet, "SEL_NOTAS_EMITIDAS_ITENS", 0)

            Bs.DataSource = MyDataSet
            Bs.DataMember = MyDataSet.Tables("SEL_NOTAS_EMITIDAS_ITENS").TableName
            dgv_Detalhamento.DataSource = Bs

            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            ElseIf dgv_Detalhamento.RowCount > 0 Then
                ' Desmarca a grid
                dgv_Detalhamento.ClearSelection()
                ' Marca a linha que corresponde ao ultimo registro atualizado
                If Linha_Atual >= 0 Then	            ' Marca linha atual
                    ' Executa o reposicionamento da linha
                    dgv_Detalhamento.Rows(0).Selected = False
                    ' Linha_Atual is the row saved by the grid double-click and must be below
                    ' RowCount; an index past the last row makes Rows() raise, which the Catch
                    ' reports.
                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                    dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                    dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow	' Linha Superior visivel
                End If
            End If

            Procedures.Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Renumbers CD_ITEM for the note to 1, 2, 3 in the current order, so items 1, 3, 4 become 1,
    ''' 2, 3. Rows are read in ascending order and each new number is at most the old one, so the
    ''' target number is either the row's own or one already vacated earlier in the loop.
    ''' </summary>
    Private Sub Atualiza_Item()

        Try

            Dim Rst As New Recordset
            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Dim sSql As String = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = " & Val(ed_Nota.Text) & ") ORDER BY CD_ITEM"
            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, sSql)
            sSql = String.Empty

            If Rst.RecordCount > 0 Then

                Dim Linha As Integer = 1
                Rst.MoveFirst()
                Do While Not Rst.EOF
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET CD_ITEM = " & Linha & " " &
                                              "WHERE (CD_NOTA = " & Val(ed_Nota.Text) & ") " &
                                              "AND (CD_ITEM = " & Rst.Fields("CD_ITEM").Value & ")")
                    Linha += 1
                    Rst.MoveNext()
                Loop
                ' GravarMD5 gets the note filter and table name only after every row has its final
                ' number, and it is not called when the note has no items.
                GravarMD5($"CD_NOTA = {Val(ed_Nota.Text)}", "TBL_NOTAS_EMITIDAS_ITENS", "")
            End If

            Rst.Close()
            Rst = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Sets header alignment for the named columns, which must already exist, so this runs after
    ''' the grid is bound; a missing column makes Columns() return Nothing and the Catch skips the
    ''' remaining lines.
    ''' </summary>
    Private Sub Alinha_Header()

        Try

            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns("DS_UNIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_CFOP").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_EXTENSAO_CONTABIL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_SITTRIBUTARIA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_CME").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_CME").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns("CD_NCM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_UNITARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_ICMS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_OUTRAS_ICMS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_ISENTAS_ICMS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_ADUANEIRO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With AutoGenerateColumns off, later DataSource assignments keep the current columns
            ' instead of adding new ones.
            dgv_Detalhamento.AutoGenerateColumns = False

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Copies the CME code and description set for the note's document type in
    ''' frm_Outras_Notas.txt_TipoDoc into txt_CME and lbl_CME; a null column, or no row, leaves the
    ''' current value.
    ''' </summary>
    Private Sub Busca_Natureza_Tipo_Documento()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza de Estoque - Tipo Documento."
            System.Windows.Forms.Application.DoEvents()

            Dim Rst As New Recordset
            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Dim sSql As String = "SELECT CD_CME, DS_CME FROM DBO.SEL_TIPO_DOCUMENTOS WHERE CD_TIPODOCUMENTO = " & Val(frm_Outras_Notas.txt_TipoDoc.Text)
            Procedures.Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, sSql)

            sSql = String.Empty
            If Rst.RecordCount > 0 Then

                If Not IsDBNull(Rst.Fields("CD_CME").Value) Then txt_CME.Text = Rst.Fields("CD_CME").Value
                If Not IsDBNull(Rst.Fields("DS_CME").Value) Then lbl_CME.Text = Rst.Fields("DS_CME").Value

            End If
            Rst.Close()
            Rst = Nothing

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Also fills the CME from the document type, but joins TBL_CME so it can read X_II and switch
    ''' the customs value and IOF fields; a non-numeric document type skips the lookup.
    ''' </summary>
    Private Sub Busca_Natureza()

        Try
            st_Status.Text = "Aguarde... Buscando CME - Conforme Configurações."
            Application.DoEvents()

            Dim Pesquisa As String = ""
            Dim Tipo_Doc As String = frm_Outras_Notas.txt_TipoDoc.Text

            If IsNumeric(Tipo_Doc) Then

                Dim Rst As New Recordset
                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Pesquisa = "SELECT DBO.TBL_CME.DS_CME, DBO.TBL_CME.X_II, DBO.TBL_TIPO_DOCUMENTOS.CD_CME " & _
                            "FROM DBO.TBL_CME INNER JOIN DBO.TBL_TIPO_DOCUMENTOS ON DBO.TBL_CME.CD_CME = DBO.TBL_TIPO_DOCUMENTOS.CD_CME " & _
                            "WHERE (DBO.TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO = " & Tipo_Doc & ")"

                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Pesquisa)
                Pesquisa = String.Empty

                If Rst.RecordCount > 0 Then
                    txt_CME.Text = Rst.Fields("CD_CME").Value
                    lbl_CME.Text = Rst.Fields("DS_CME").Value
                    ' X_II True enables the customs value and IOF boxes with their labels, and
                    ' otherwise all four are disabled; nothing changes when no row is found.
                    If Rst.Fields("X_II").Value = True Then
                        lab_VlAduaneiro.Enabled = True
                        txt_VlAduaneiro.Enabled = True
                        lab_VlIOF.Enabled = True
                        txt_IOF.Enabled = True
                    Else
                        lab_VlAduaneiro.Enabled = False
                        txt_VlAduaneiro.Enabled = False
                        lab_VlIOF.Enabled = False
                        txt_IOF.Enabled = False
                    End If
                    ' Runs only when a row was found, queueing a Tab so that focus moves to the
                    ' next control after the CME is filled.
                    SendKeys.Send("{TAB}")
                End If

                Rst.Close()
                Rst = Nothing

            End If

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Decides from the entity's state registration and the CME flags whether the ICMS and ICMS ST
    ''' rate boxes can be edited, and zeroes and disables those that do not apply; a non-numeric
    ''' txt_CME exits first.
    ''' </summary>
    Private Sub Bloqueia_Aliquota_ICMS()

        Try

            If Not IsNumeric(txt_CME.Text) Then Exit Sub

            Dim Cadastro_Isento As Long = 0
            st_Status.Text = "Aguarde... Pesquisando Inscrição Estadual da Entidade."
            System.Windows.Forms.Application.DoEvents()
            ' Cadastro_Isento is 0 when NR_IE is exactly 'ISENTO' and 1 for any other returned
            ' value; case 1 reads X_ICMS_CONTRIBUINTE and case 0 reads X_ICMS_NAO_CONTRIBUINTE.
            If Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Val(frm_Outras_Notas.txt_Entidade.Text), "", "", False) = "ISENTO" Then
                Cadastro_Isento = 0
            Else
                Cadastro_Isento = 1
            End If

            Dim Calcula_ICMS As Boolean = False
            st_Status.Text = "Aguarde... Verificando se Calcula ICMS."
            System.Windows.Forms.Application.DoEvents()
            If Cadastro_Isento = 1 Then
                Calcula_ICMS = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "X_ICMS_CONTRIBUINTE", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)
            Else
                Calcula_ICMS = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "X_ICMS_NAO_CONTRIBUINTE", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)
            End If

            ' The rate is set to '0' before the box is disabled, so a disabled box never shows an
            ' earlier rate.
            If Not Calcula_ICMS Then
                txt_Aliquota_ICMS.Text = "0"
                txt_Aliquota_ICMS.Enabled = False
                lab_Aliquota_ICMS.Enabled = False
            Else
                txt_Aliquota_ICMS.Enabled = True
                lab_Aliquota_ICMS.Enabled = True
            End If

            st_Status.Text = "Aguarde... Verificando se Calcula ICMS ST."
            System.Windows.Forms.Application.DoEvents()
            ' X_SITTRIBUTARIA controls the ST rate and the ST margin together: both are zeroed and
            ' disabled, or both enabled, along with their labels.
            If Not CBool(Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "X_SITTRIBUTARIA", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)) Then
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
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
