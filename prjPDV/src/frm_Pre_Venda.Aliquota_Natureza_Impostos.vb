' Works out the tax data for one pre-sale item, namely the CME code and description and the ICMS,
' ICMS-ST, margin, reduction, PIS and COFINS rates, and keeps it all in form-level fields that the
' methods here share. Get_Impostos is the entry point. It clears those fields and asks
' Get_Grade_Tributaria for a tax-grid row; when none comes back, it falls back to Busca_Natureza,
' Get_Aliquota_ICMS and Validar_Reducao, in that order. Busca_Natureza must run first because
' Get_Aliquota_ICMS reads Cod_CME to decide whether the rate is forced to zero. Ajusta_NrItens
' separately renumbers the current user's import rows. Each method sends exceptions to Trata_Erros
' rather than rethrowing.
Imports ADODB
Imports System.Math
Imports nMivorio.Tools
Imports Mivorio.Empresarial.Utilitarios
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports Mivorio.Empresarial.Design.ViewModels
Imports CrystalDecisions.Shared
Imports Mivorio.Empresarial.BD

Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renumbers CD_ITEM for the current user's rows in TMP_IMPORTAR_LANCAMENTOS into a gapless
    ''' sequence that keeps the existing order. For example, items 2, 5 and 9 become 1, 2 and 3.
    ''' </summary>
    Private Sub Ajusta_NrItens()
        Dim RsAux As Recordset
        Dim Sql As String
        Dim Cont As Int64

        Try
            frm_Principal.st_Status.Text = "Aguarde... Ajustando Itens."
            Application.DoEvents()

            RsAux = New Recordset
            With RsAux
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor is used so that RecordCount holds the real row count, which
                ' the check below relies on.
                .CursorLocation = CursorLocationEnum.adUseClient
                Sql = "SELECT * FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_ITEM"
                .Open(Sql, System.Reflection.Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                ' Also clears the shared Codigo_Pesquisado field as a side effect of renumbering.
                Codigo_Pesquisado = 0
                Sql = String.Empty
                If .RecordCount > 0 Then
                    .MoveFirst()
                    Cont = 1
                    While Not .EOF
                        ' Each row is updated through a separate statement keyed by CD_ID, while
                        ' the read-only recordset keeps the order from the original ORDER BY
                        ' CD_ITEM. The renumbering therefore follows the old order even as values
                        ' change.
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TMP_IMPORTAR_LANCAMENTOS SET CD_ITEM = " & Cont & " WHERE CD_ID = " & .Fields("CD_ID").Value)
                        Cont = Cont + 1
                        .MoveNext()
                    End While
                End If
                .Close()
            End With
            RsAux = Nothing
            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            ' Errors are reported with the method name and are not rethrown, so any rows already
            ' updated keep their new numbers.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets Aliquota_ICMS for the product and then calls Formata_Campos. The value depends on the
    ''' customer's contributor status, the CME flags, the material's in-state rate, the pre-sale's
    ''' state rates, and finally a branch-level override.
    ''' </summary>
    Private Sub Get_Aliquota_ICMS(Cod_Produto As String)
        Dim UF_Filial As String
        Dim UF_Cliente As String
        Dim Codigo_Contribuinte As Int64 = 0
        Try
            ' A non-numeric product code leaves Aliquota_ICMS as it was and skips Formata_Campos.
            If Not IsNumeric(Cod_Produto) Then
                Exit Sub
            End If
            ' The customer's state is read here only for the final comparison with the branch
            ' state, which decides whether the branch-specific override applies.
            UF_Cliente = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_UF", "SEL_CLIENTES",
                                            "CD_ENTIDADE = " & Val(txt_Cliente.Text),
                                            "", "", False)

            ' The branch state is taken from the main form's status bar, so that label must
            ' already be filled.
            UF_Filial = frm_Principal.st_UF.Text
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Inscrição Estadual da Entidade."
            Application.DoEvents()
            ' The entity counts as a non-contributor (0) only when its state registration is
            ' literally "ISENTO". Any other value, including an empty one, counts as a contributor
            ' (1).
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Val(txt_Cliente.Text), "", "", False) = "ISENTO" Then
                Codigo_Contribuinte = 0
            Else
                Codigo_Contribuinte = 1
            End If

            ' This check only applies when Busca_Natureza or the tax grid has already set a
            ' numeric Cod_CME. Its contributor or non-contributor flag can force the rate to 0.
            If IsNumeric(Cod_CME) Then
                Dim x_Contribuinte_CME As Boolean = False
                If Codigo_Contribuinte = 1 Then
                    x_Contribuinte_CME = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_ICMS_CONTRIBUINTE", "TBL_CME",
                                                            "CD_CME = " & Cod_CME, "", "", False)
                Else
                    x_Contribuinte_CME = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_ICMS_NAO_CONTRIBUINTE", "TBL_CME",
                                                            "CD_CME = " & Cod_CME, "", "", False)
                End If
                ' With the CME flag off, the rate is 0 and the method returns at once, so none of
                ' the later lookups or the branch override can change it.
                If x_Contribuinte_CME = False Then
                    Aliquota_ICMS = 0
                    Formata_Campos()
                    Exit Sub
                End If
            End If

            ' When Verifica_UF_Filial_Entidade returns True for this branch and customer, the
            ' material's own in-state rate is tried first.
            If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CType(txt_Cliente.Text, Integer)) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Material."
                Application.DoEvents()
                Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS_DENTRO_UF", "TBL_MATERIAIS",
                                                   "CD_MATERIAL = " & Cod_Produto,
                                                   "", "", False)
                ' A missing or non-numeric material rate becomes 0, so that the fallback lookup by
                ' pre-sale below is used.
                If Not IsNumeric(Aliquota_ICMS) Then
                    Aliquota_ICMS = 0
                End If
                If Aliquota_ICMS <= 0 Then
                    If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CType(txt_Cliente.Text, Integer)) = True Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                        Application.DoEvents()
                        Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_PRE_VENDA",
                                                           "CD_PRE_VENDA = " & lbl_Cod.Text,
                                                           "", "", False)
                    Else
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                        Application.DoEvents()
                        ' Outside the branch state, only contributors get AL_ICMS_FORA.
                        ' Non-contributors still get AL_ICMS_DENTRO. The view is keyed by the
                        ' pre-sale code shown in lbl_Cod.
                        If Codigo_Contribuinte = 1 Then
                            Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_PRE_VENDA",
                                                               "CD_PRE_VENDA = " & lbl_Cod.Text,
                                                               "", "", False)
                        Else
                            Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_PRE_VENDA",
                                                               "CD_PRE_VENDA = " & lbl_Cod.Text,
                                                               "", "", False)
                        End If
                    End If
                End If
            Else
                ' Here the material rate is skipped. The check uses whatever Aliquota_ICMS already
                ' holds; Get_Impostos resets it to "0" before calling, so on that path the
                ' pre-sale lookup always runs.
                If Aliquota_ICMS <= 0 Then
                    If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CType(txt_Cliente.Text, Integer)) = True Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                        Application.DoEvents()
                        Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_PRE_VENDA",
                                                           "CD_PRE_VENDA = " & lbl_Cod.Text,
                                                           "", "", False)
                    Else
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                        Application.DoEvents()
                        If Codigo_Contribuinte = 1 Then
                            Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_PRE_VENDA",
                                                               "CD_PRE_VENDA = " & lbl_Cod.Text,
                                                               "", "", False)
                        Else
                            Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_PRE_VENDA",
                                                               "CD_PRE_VENDA = " & lbl_Cod.Text,
                                                               "", "", False)
                        End If
                    End If
                End If
            End If

            ' When customer and branch share a state, a numeric result from
            ' Get_ICMS_Detalhamento_Empresa_Filial overrides every rate chosen above. A
            ' non-numeric result keeps the earlier value.
            If UF_Cliente = UF_Filial Then
                Dim Result As String
                Result = Get_ICMS_Detalhamento_Empresa_Filial(Cod_Produto)
                If IsNumeric(Result) Then
                    Aliquota_ICMS = Result
                End If
            End If
            Formata_Campos()
            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the CME code and description for the product by trying four sources in turn: the
    ''' material for this company, the material itself, its subgroup, and the branch. The first
    ''' source with a numeric code wins and the method returns. Each source supplies its DUF column
    ''' when Ds_UF_Entidade equals the branch state, and its FUF column otherwise.
    ''' </summary>
    Private Sub Busca_Natureza(Cod_Produto As String)

        Dim UF_Filial As String
        Dim RsAux As Recordset
        Dim RsMat As Recordset
        Dim RsSub As Recordset
        Dim RsEmp As Recordset
        Dim Sql As String
        ' Starts as "0", so when the material row is missing, the subgroup lookup below filters on
        ' CD_SUBGRUPO = 0.
        Dim Cod_Subgrupo As String = 0
        Try
            UF_Filial = frm_Principal.st_UF.Text

            frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza - Conforme Configurações."
            Application.DoEvents()

            ' A non-numeric product code skips every lookup and leaves Cod_CME and Ds_CME
            ' unchanged.
            If IsNumeric(Cod_Produto) Then

                RsAux = New Recordset
                With RsAux
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_CME_DUF, " &
                          "CD_CME_FUF, " &
                          "DS_CME_DUF, " &
                          "DS_CME_FUF " &
                          "FROM DBO.SEL_MATERIAIS_CME_EMPRESA " &
                          "WHERE CD_MATERIAL = " & Cod_Produto &
                          " AND CD_EMPRESA = " & Codigo_Empresa
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsAux, Sql)
                    Sql = String.Empty
                    If .RecordCount > 0 Then
                        ' Ds_UF_Entidade must already be set by the caller. Get_Impostos loads it
                        ' from TbNFEntrada before calling.
                        If Ds_UF_Entidade = UF_Filial Then
                            If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                Cod_CME = .Fields("CD_CME_DUF").Value
                                Ds_CME = .Fields("DS_CME_DUF").Value
                                .Close()
                                RsAux = Nothing
                                Exit Sub
                            End If
                        Else
                            If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                Cod_CME = .Fields("CD_CME_FUF").Value
                                Ds_CME = .Fields("DS_CME_FUF").Value
                                .Close()
                                RsAux = Nothing
                                Exit Sub
                            End If
                        End If
                    End If
                    .Close()
                End With

                ' The material query also supplies CD_SUBGRUPO, which is the key for the next
                ' source. It is read before the CME check, so the next query gets it even when
                ' this row has no CME.
                RsMat = New Recordset
                With RsMat
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_CME_DUF, " &
                          "CD_CME_FUF, " &
                          "DS_CME_DUF, " &
                          "DS_CME_FUF, " &
                          "CD_SUBGRUPO " &
                          "FROM DBO.SEL_MATERIAIS " &
                          "WHERE CD_MATERIAL = " & Cod_Produto
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsMat, Sql)
                    Sql = String.Empty
                    If .RecordCount > 0 Then
                        Cod_Subgrupo = .Fields("CD_SUBGRUPO").Value
                        If Ds_UF_Entidade = UF_Filial Then
                            If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                Cod_CME = .Fields("CD_CME_DUF").Value
                                Ds_CME = .Fields("DS_CME_DUF").Value
                                .Close()
                                RsMat = Nothing
                                Exit Sub
                            End If
                        Else
                            If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                Cod_CME = .Fields("CD_CME_FUF").Value
                                Ds_CME = .Fields("DS_CME_FUF").Value
                                .Close()
                                RsMat = Nothing
                                Exit Sub
                            End If
                        End If
                    End If
                    .Close()
                End With

                ' The subgroup is consulted only when neither the company-specific nor the general
                ' material record gave a numeric CME in the applicable column.
                RsSub = New Recordset
                With RsSub
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_CME_DUF, " &
                          "CD_CME_FUF, " &
                          "DS_CME_DUF, " &
                          "DS_CME_FUF " &
                          "FROM DBO.SEL_MATERIAIS_SUBGRUPO " &
                          "WHERE CD_SUBGRUPO = " & Cod_Subgrupo
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsSub, Sql)
                    Sql = String.Empty
                    If .RecordCount > 0 Then
                        If Ds_UF_Entidade = UF_Filial Then
                            If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                Cod_CME = .Fields("CD_CME_DUF").Value
                                Ds_CME = .Fields("DS_CME_DUF").Value
                                .Close()
                                RsSub = Nothing
                                Exit Sub
                            End If
                        Else
                            If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                Cod_CME = .Fields("CD_CME_FUF").Value
                                Ds_CME = .Fields("DS_CME_FUF").Value
                                .Close()
                                RsSub = Nothing
                                Exit Sub
                            End If
                        End If
                    End If
                    .Close()
                End With

                ' The branch configuration is the last source. If it also lacks a numeric code,
                ' Cod_CME keeps its previous value.
                RsEmp = New Recordset
                With RsEmp
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_CME_DUF, " &
                          "CD_CME_FUF, " &
                          "DS_CME_DUF, " &
                          "DS_CME_FUF " &
                          "FROM DBO.SEL_EMPRESAS_FILIAIS " &
                          "WHERE CD_FILIAL = " & Codigo_Filial
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsEmp, Sql)
                    Sql = String.Empty
                    If .RecordCount > 0 Then
                        If Ds_UF_Entidade = UF_Filial Then
                            If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                Cod_CME = .Fields("CD_CME_DUF").Value
                                Ds_CME = .Fields("DS_CME_DUF").Value
                                .Close()
                                RsEmp = Nothing
                                Exit Sub
                            End If
                        Else
                            If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                Cod_CME = .Fields("CD_CME_FUF").Value
                                Ds_CME = .Fields("DS_CME_FUF").Value
                                .Close()
                                RsEmp = Nothing
                                Exit Sub
                            End If
                        End If
                    End If
                    .Close()
                End With

            End If

            ' The early exits after a match return before this line, so the status bar keeps
            ' showing the search message in those cases.
            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Fills all tax fields for the product. X_Buscou_CME = True means the grid's CME is ignored;
    ''' since Cod_CME was just cleared, the final check then runs Busca_Natureza.
    ''' </summary>
    Private Sub Get_Impostos(X_Buscou_CME As Boolean, Cod_Produto As String)
        Try
            ' All shared tax fields are reset first, so values from a previous product never carry
            ' over. This includes the early exit for a non-numeric code, which leaves everything
            ' at empty or zero.
            Cod_CME = ""
            Ds_CME = ""
            Ds_UF_Entidade = ""
            Pr_Reducao_ICMS = "0"
            Pr_Reducao_ICMSST = "0"
            Aliquota_Margem_ST = "0"
            Aliquota_ICMS = "0"
            Aliquota_ICMS_ST = "0"

            Al_PIS = 0
            Al_COFINS = 0

            ' The entity's state comes from the current TbNFEntrada row. Busca_Natureza and the
            ' grid lookup both depend on it.
            Ds_UF_Entidade = TbNFEntrada.Fields("DS_UF_CLIENTE").Value

            If Not IsNumeric(Cod_Produto) Then
                Exit Sub
            End If

            ' Requests the tax grid for this customer, product and state. Only the first row of
            ' the first table is used.
            Dim Imposto As DataSet = Get_Grade_Tributaria(Me, "", txt_Cliente.Text, Cod_Produto, Ds_UF_Entidade, False, 0, 0)
            If Imposto.Tables.Count > 0 Then
                If Imposto.Tables(0).Rows.Count > 0 Then
                    ' The grid's CME is taken only when the caller has not already found one and
                    ' CD_CME_SAIDA is numeric. Otherwise Cod_CME stays empty until the final
                    ' check.
                    If X_Buscou_CME = False Then
                        If IsNumeric(Imposto.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString()) Then
                            Cod_CME = Imposto.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString()
                            Ds_CME = Imposto.Tables(0).Rows(0).Item("DS_CME_SAIDA").ToString()
                        End If
                    End If
                    ' All grid rates are copied as strings, exactly as the grid returns them.
                    ' Unlike PIS and COFINS below, they are not checked for being numeric.
                    Aliquota_ICMS = Imposto.Tables(0).Rows(0).Item("AL_ICMS").ToString()
                    Aliquota_ICMS_ST = Imposto.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString()
                    Aliquota_Margem_ST = Imposto.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString()
                    Pr_Reducao_ICMS = Imposto.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString()
                    Pr_Reducao_ICMSST = Imposto.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMSST").ToString()
                    ' PIS and COFINS are replaced only when the grid gives a positive rate;
                    ' otherwise they stay "0". A non-numeric value also leaves the rate at "0".
                    If IsNumeric(Imposto.Tables(0).Rows(0).Item("AL_PIS").ToString()) AndAlso Imposto.Tables(0).Rows(0).Item("AL_PIS").ToString() > 0 Then
                        Al_PIS = Imposto.Tables(0).Rows(0).Item("AL_PIS").ToString()
                    End If
                    If IsNumeric(Imposto.Tables(0).Rows(0).Item("AL_COFINS").ToString()) AndAlso Imposto.Tables(0).Rows(0).Item("AL_COFINS").ToString() > 0 Then
                        Al_COFINS = Imposto.Tables(0).Rows(0).Item("AL_COFINS").ToString()
                    End If
                Else
                    ' With no grid row, the older path runs. Busca_Natureza first sets Cod_CME,
                    ' which Get_Aliquota_ICMS then reads, and Validar_Reducao runs last.
                    Call Busca_Natureza(Cod_Produto)
                    Call Get_Aliquota_ICMS(Cod_Produto)
                    Call Validar_Reducao(Cod_Produto)
                End If
            Else
                Call Busca_Natureza(Cod_Produto)
                Call Get_Aliquota_ICMS(Cod_Produto)
                Call Validar_Reducao(Cod_Produto)
            End If

            ' Any path that ends without a numeric CME falls back to Busca_Natureza: grid rows
            ' without a usable CME, X_Buscou_CME = True, or a fallback that found none. This may
            ' run Busca_Natureza a second time.
            If Not IsNumeric(Cod_CME) Then
                Call Busca_Natureza(Cod_Produto)
            End If

        Catch Ex As Exception
            ' Exceptions are reported and swallowed, so the fields may be left partly filled from
            ' the reset and whatever steps had completed.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try
    End Sub

End Class
