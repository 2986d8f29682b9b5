' Handles the budget form's header fields: it resets the form for a new record, cleans and formats
' its numeric boxes, checks the products value, looks up service withholding rates and reloads the
' summed totals for the current code. Results go to the form's text boxes and to the shared fields
' Aliquota_INSS, Aliquota_IRRF, Aliquota_CSLL and Vl_Desconto_Itens, and progress shows in
' frm_Principal's status bar. Formata_Campos is the common last step: Novo and Carrega_Totais_NF
' both fill the boxes first and then call it so that the values are shown in a consistent format.
' Every method sends exceptions to Trata_Erros with its own name.
Imports ADODB

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comando 0 is the button path: it stops if Novo is disabled and offers to save first when
    ''' Editar is disabled. Comando 2 closes the main recordset. Any other value skips both checks
    ''' and only clears and formats the form.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            ' Lets the status text repaint before the work below runs.
            Application.DoEvents()
            If Comando = 0 Then
                If btn_Novo.Enabled = False Then
                    Exit Sub
                End If
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", vbYesNo + vbQuestion, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If
            If Comando = 2 Then
                ' A State of 1 means the recordset is open, and Close is only called in that case.
                If TbOrcamentos.State = 1 Then TbOrcamentos.Close()
            End If
            Call Type_Cast(Me)
            Call Formata_Campos()
            Call Controla_Botoes(1)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two passes. The first writes a numeric default into every box that does not hold a
    ''' number, so the CDbl calls in the second pass, which does the formatting, cannot fail on
    ''' blank or typed text.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()
            If Not IsNumeric(txt_VlFrete_NF.Text) Then txt_VlFrete_NF.Text = 0
            If Not IsNumeric(ed_NrItens.Text) Then ed_NrItens.Text = 0
            If Not IsNumeric(ed_VlICMS.Text) Then ed_VlICMS.Text = 0
            If Not IsNumeric(ed_VlIPI.Text) Then ed_VlIPI.Text = 0
            If Not IsNumeric(ed_VlProdutos.Text) Then ed_VlProdutos.Text = 0
            If Not IsNumeric(ed_VlTotal.Text) Then ed_VlTotal.Text = 0
            If Not IsNumeric(ed_VlTotal_Desconto.Text) Then ed_VlTotal_Desconto.Text = 0
            If Not IsNumeric(txt_VlDesconto.Text) Then txt_VlDesconto.Text = 0
            If Not IsNumeric(txt_PrDesconto.Text) Then txt_PrDesconto.Text = 0
            If Not IsNumeric(txt_VlOutras.Text) Then txt_VlOutras.Text = 0
            If Not IsNumeric(ed_VlICMS_Subst.Text) Then ed_VlICMS_Subst.Text = 0
            ' The exchange rate defaults to 1, while every other field defaults to 0.
            If Not IsNumeric(txt_VlCotacao.Text) Then txt_VlCotacao.Text = 1
            If Not IsNumeric(txt_NrPeso_Bruto.Text) Then txt_NrPeso_Bruto.Text = 0
            If Not IsNumeric(txt_NrPeso_Liquido.Text) Then txt_NrPeso_Liquido.Text = 0
            If Not IsNumeric(txt_NrVolumes.Text) Then txt_NrVolumes.Text = 0

            ' Formats with group separators and four decimals, so 2 becomes "2.0000".
            txt_VlCotacao.Text = Format(CDbl(txt_VlCotacao.Text), "#,####0.0000")
            txt_VlFrete_NF.Text = Format(txt_VlFrete_NF.Text, "Standard")
            ed_VlICMS.Text = Format(ed_VlICMS.Text, "Standard")
            ed_VlIPI.Text = Format(ed_VlIPI.Text, "Standard")
            ed_VlProdutos.Text = Format(ed_VlProdutos.Text, "Standard")
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")
            ed_VlTotal_Desconto.Text = Format(ed_VlTotal_Desconto.Text, "Standard")
            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_PrDesconto.Text = Format(txt_PrDesconto.Text, "Standard")
            txt_VlOutras.Text = Format(txt_VlOutras.Text, "Standard")
            ed_VlICMS_Subst.Text = Format(ed_VlICMS_Subst.Text, "Standard")
            ' Weights keep three decimals and are rounded, so 12.3456 becomes "12.346".
            txt_NrPeso_Bruto.Text = Format(CDbl(txt_NrPeso_Bruto.Text), "#,###0.000")
            txt_NrPeso_Liquido.Text = Format(CDbl(txt_NrPeso_Liquido.Text), "#,###0.000")
            txt_NrVolumes.Text = Format(CDbl(txt_NrVolumes.Text), "Standard")
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the products value is zero or negative. If the box is not numeric, CDbl
    ''' throws, and the function returns its default of False after the error is reported.
    ''' </summary>
    Private Function Verifica_Itens() As Boolean
        Try
            If CDbl(ed_VlProdutos.Text) <= 0 Then
                Verifica_Itens = True
            Else
                Verifica_Itens = False
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Sets the three withholding rates for a CME code and a service. The CME row decides which
    ''' taxes apply. The company's tax row gives the base rates, and the service's own configuration
    ''' can override INSS and IRRF.
    ''' </summary>
    Private Sub Get_Aliquota_Impostos(ByVal Cd_CME As String, ByVal Cd_Servico As String)
        Try
            Dim X_INSS, X_IRRF, X_CSLL As Boolean
            Dim TbCME, TbImpostos As Recordset
            Dim Sql_Texto As String

            X_INSS = False
            X_IRRF = False
            X_CSLL = False
            ' Clears the shared rates first, so values from an earlier call do not remain when a
            ' lookup finds no row.
            Aliquota_INSS = 0
            Aliquota_IRRF = 0
            Aliquota_CSLL = 0

            TbCME = New Recordset
            With TbCME
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Single quotes are doubled so the code stays one SQL string literal.
                Sql_Texto = "SELECT X_CSLL, X_INSS, X_IRRF FROM DBO.TBL_CME WHERE CD_CME = '" & Replace(Cd_CME, "'", "''") & "'"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbCME, Sql_Texto)
                Sql_Texto = String.Empty
                ' With no CME row every flag stays False, which makes all three rates 0 below.
                If .RecordCount > 0 Then
                    X_INSS = .Fields("X_INSS").Value
                    X_CSLL = .Fields("X_CSLL").Value
                    X_IRRF = .Fields("X_IRRF").Value
                Else
                    X_INSS = False
                    X_IRRF = False
                    X_CSLL = False
                End If
                .Close()
            End With
            TbCME = Nothing

            TbImpostos = New Recordset
            With TbImpostos
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Codigo_Empresa is concatenated without quotes, as a number, and only the first
                ' returned row is read.
                Sql_Texto = "SELECT PR_INSS_SERVICO, PR_IRRF_SERVICO, PR_CSSL_SERVICO " &
                    "FROM DBO.TBL_IMPOSTOS " &
                    "WHERE CD_EMPRESA = " & Codigo_Empresa
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbImpostos, Sql_Texto)
                Sql_Texto = String.Empty
                If .RecordCount > 0 Then
                    Dim Ds As DataSet = New DataSet()

                    Ds = Get_Configuracoes_Materiais_Servicos(Cd_Servico)

                    If X_INSS = False Then
                        Aliquota_INSS = 0
                    Else
                        Aliquota_INSS = .Fields("PR_INSS_SERVICO").Value
                        ' The service rate replaces the company rate only when it is above zero.
                        ' Example: company 11 and service 3.5 gives 3.5, while service 0 keeps 11.
                        ' AndAlso stops the check before it indexes a missing table or row.
                        If Ds.Tables.Count > 0 AndAlso Ds.Tables(0).Rows.Count > 0 AndAlso CDbl(Ds.Tables(0).Rows(0)("PR_INSS").ToString) > 0 Then
                            Aliquota_INSS = Ds.Tables(0).Rows(0)("PR_INSS").ToString
                        End If
                    End If

                    If X_IRRF = False Then
                        Aliquota_IRRF = 0
                    Else
                        Aliquota_IRRF = .Fields("PR_IRRF_SERVICO").Value
                        If Ds.Tables.Count > 0 AndAlso Ds.Tables(0).Rows.Count > 0 AndAlso CDbl(Ds.Tables(0).Rows(0)("PR_IRRF").ToString) > 0 Then
                            Aliquota_IRRF = Ds.Tables(0).Rows(0)("PR_IRRF").ToString
                        End If
                    End If

                    If X_CSLL = False Then
                        Aliquota_CSLL = 0
                    Else
                        ' CSLL has no per-service override and always uses the company rate.
                        Aliquota_CSLL = .Fields("PR_CSSL_SERVICO").Value
                    End If
                Else
                    ' With no company tax row every rate is 0, whatever the CME flags say.
                    Aliquota_CSLL = 0
                    Aliquota_INSS = 0
                    Aliquota_IRRF = 0
                End If
                .Close()
            End With
            TbImpostos = Nothing
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sums every TBL_ORCAMENTOS row that has the code in lbl_Cod and copies the totals into the
    ''' read-only boxes. It then reformats all the boxes through Formata_Campos.
    ''' </summary>
    Private Sub Carrega_Totais_NF()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais da Nota Fiscal."
            Application.DoEvents()
            Call Loading_Inicia()
            Dim Sql_Texto As String
            ' Closes the totals recordset when it is already open, so it can be opened again with
            ' the new query.
            If TbOrcamentos_Total.State = 1 Then TbOrcamentos_Total.Close()

            ' ISNULL turns the sum for a code with no rows into 0, so the fields read below are
            ' never DBNull.
            Sql_Texto = "SELECT ISNULL(SUM(NR_ITENS),0) AS NR_ITENS, " &
                "ISNULL(SUM(VL_ICMS_SUBST),0) AS VL_ICMS_SUBST, " &
                "ISNULL(SUM(VL_MATERIAIS),0) AS VL_MATERIAIS, " &
                "ISNULL(SUM(VL_SERVICOS),0) AS VL_SERVICOS, " &
                "ISNULL(SUM(VL_IPI),0) AS VL_IPI, " &
                "ISNULL(SUM(VL_FRETE),0) AS VL_FRETE, " &
                "ISNULL(SUM(VL_OUTRAS),0) AS VL_OUTRAS, " &
                "ISNULL(SUM(VL_ICMS),0) AS VL_ICMS, " &
                "ISNULL(SUM(VL_DESCONTO_ITENS),0) AS VL_DESCONTO_ITENS, " &
                "ISNULL(SUM(VL_DESCONTO),0) AS VL_DESCONTO, " &
                "ISNULL(SUM(VL_TOTAL),0) AS VL_TOTAL, " &
                "ISNULL(SUM(VL_DESCONTO_SERVICOS),0) AS VL_DESCONTO_SERVICOS " &
              "FROM DBO.TBL_ORCAMENTOS " &
              "WHERE (CD_ORCAMENTO = '" & Replace(lbl_Cod.Text, "'", "''") & "')"
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbOrcamentos_Total, Sql_Texto)
            Sql_Texto = String.Empty
            With TbOrcamentos_Total
                ' Runs the query again on the opened recordset before the fields are read.
                .Requery()
                ' The items discount is also kept in a form-level field for use outside this
                ' method.
                Vl_Desconto_Itens = .Fields("VL_DESCONTO_ITENS").Value
                ed_VlICMS.Text = .Fields("Vl_ICMS").Value
                ed_VlIPI.Text = .Fields("Vl_IPI").Value
                ed_VlProdutos.Text = .Fields("VL_MATERIAIS").Value
                ed_VlServicos.Text = .Fields("VL_SERVICOS").Value
                ' The displayed discount combines item and service discounts. For example, 10 + 5
                ' shows 15.
                ed_VlTotal_Desconto.Text = CDbl(.Fields("VL_DESCONTO_ITENS").Value) + CDbl(.Fields("VL_DESCONTO_SERVICOS").Value)
                ed_VlTotal.Text = CDbl(.Fields("VL_TOTAL").Value)
                ed_NrItens.Text = .Fields("NR_ITENS").Value
                ed_VlICMS_Subst.Text = .Fields("VL_ICMS_SUBST").Value
            End With
            ' The database values are written unformatted above, and this call gives them the same
            ' display format as the rest of the form.
            Call Formata_Campos()
            Call Loading_Fim()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
