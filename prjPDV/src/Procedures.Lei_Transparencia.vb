' Appends the approximate-tax disclosure text to the additional-information field of invoice
' service rows and invoice item rows, clears imported item observations when the setting says so,
' and checks whether a lot is past its due date. The two disclosure procedures run the same way:
' they read one row by launch code and item code, turn missing or non-numeric tax amounts into
' zero, and build the text in one of two formats chosen by Variaveis.Nr_Padrao_Lei_Transparencia.
' They then write the text back with an UPDATE. Every procedure sends exceptions to Trata_Erros
' with the form name, so callers see no exception.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports ADODB
Imports MRG.Controls.UI
Imports System.Type
Imports Pririro.Fiscal
Imports iTextSharp.text.pdf
Imports System.Windows.Forms
Imports System.Reflection
Imports Mivorio.Empresarial.DBO
Partial Module Procedures

    ''' <summary>
    ''' Builds the disclosure text for one row of TBL_NOTAS_FATURAMENTO_SERVICOS and writes it back
    ''' to that row. Ds_Obs is ByVal, so replacing it with the stored value only changes the local
    ''' copy. The stored observation, when it is not null, takes the place of whatever the caller
    ''' passed.
    ''' </summary>
    Public Sub Lei_Transparencia_Servicos(ByVal Formulario As Form, Ds_Obs As String, Cod_Lancamento As String, Cod_Item As String)

        Dim Vl_Impostos As String = String.Empty
        Dim Nr_Aliq_Impostos As String = String.Empty
        Dim Vl_Impostos_Fed As String = String.Empty
        Dim Nr_Aliq_Impostos_Fed As String = String.Empty
        Dim Vl_Impostos_Est As String = String.Empty
        Dim Nr_Aliq_Impostos_Est As String = String.Empty
        Dim Vl_Impostos_Mun As String = String.Empty
        Dim Nr_Aliq_Impostos_Mun As String = String.Empty

        Try

            ' A setting of 0 turns the disclosure off. A setting of 2 gives the single-total
            ' format, and any other nonzero value gives the per-sphere format.
            If Variaveis.Nr_Padrao_Lei_Transparencia = 0 Then

                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Lei Transparência."

            Dim Rst_Lei_Transparencia As New ADODB.Recordset
            Dim Sql_Lei_Transparencia As String = ""
            With Rst_Lei_Transparencia
                ' A client-side cursor is used so that RecordCount holds the real row count and is
                ' not -1, which the check below depends on.
                .ActiveConnection = ConexaoBd.CnBanco 'Altera a conexao em memoria em relacao ao Recordset
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' The codes are joined straight into the SQL text, so anything that is not numeric
            ' ends the procedure before a query is built.
            If Not IsNumeric(Cod_Lancamento) Or Not IsNumeric(Cod_Item) Then

                Exit Sub

            End If

            Sql_Lei_Transparencia = "SELECT DS_INFO_ADICIONAL_NFE, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL, VL_TRIBUTOS_NF_FEDERAL, NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL,  VL_TRIBUTOS_NF_MUNICIPAL, NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL, VL_TRIBUTOS_NF_ESTADUAL FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ITEM = " & Cod_Item

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, Rst_Lei_Transparencia, Sql_Lei_Transparencia)
            Sql_Lei_Transparencia = String.Empty

            ' When no row matches, every amount stays empty, is turned into "0" below, and nothing
            ' is written.
            If Rst_Lei_Transparencia.RecordCount > 0 Then

                If Not IsDBNull(Rst_Lei_Transparencia.Fields("DS_INFO_ADICIONAL_NFE").Value) = True Then

                    Ds_Obs = Trim(Rst_Lei_Transparencia.Fields("DS_INFO_ADICIONAL_NFE").Value)

                End If

                ' Convert.ToString turns a DBNull field into an empty string, which the IsNumeric
                ' checks below then replace with "0".
                Vl_Impostos = Convert.ToString(Rst_Lei_Transparencia.Fields("VL_TRIBUTOS_NF").Value)
                Nr_Aliq_Impostos = Convert.ToString(Rst_Lei_Transparencia.Fields("NR_ALIQUOTA_TRIBUTOS_NF").Value)
                Vl_Impostos_Fed = Convert.ToString(Rst_Lei_Transparencia.Fields("VL_TRIBUTOS_NF_FEDERAL").Value)
                Nr_Aliq_Impostos_Fed = Convert.ToString(Rst_Lei_Transparencia.Fields("NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL").Value)
                Vl_Impostos_Est = Convert.ToString(Rst_Lei_Transparencia.Fields("VL_TRIBUTOS_NF_ESTADUAL").Value)
                Nr_Aliq_Impostos_Est = Convert.ToString(Rst_Lei_Transparencia.Fields("NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL").Value)
                Vl_Impostos_Mun = Convert.ToString(Rst_Lei_Transparencia.Fields("VL_TRIBUTOS_NF_MUNICIPAL").Value)
                Nr_Aliq_Impostos_Mun = Convert.ToString(Rst_Lei_Transparencia.Fields("NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL").Value)

            End If

            Rst_Lei_Transparencia.Close()
            Rst_Lei_Transparencia = Nothing

            If Not IsNumeric(Cod_Item) Then

                Exit Sub

            End If

            If Not IsNumeric(Cod_Lancamento) Then

                Exit Sub

            End If

            ' The amounts stay strings and are later compared with 0. VB converts a string to
            ' Double for that comparison, and a non-numeric string would throw, so the "0" default
            ' keeps the comparisons working.
            If Not IsNumeric(Vl_Impostos) Then Vl_Impostos = "0"
            If Not IsNumeric(Nr_Aliq_Impostos) Then Nr_Aliq_Impostos = "0"
            If Not IsNumeric(Vl_Impostos_Fed) Then Vl_Impostos_Fed = "0"
            If Not IsNumeric(Nr_Aliq_Impostos_Fed) Then Nr_Aliq_Impostos_Fed = "0"
            If Not IsNumeric(Vl_Impostos_Est) Then Vl_Impostos_Est = "0"
            If Not IsNumeric(Nr_Aliq_Impostos_Est) Then Nr_Aliq_Impostos_Est = "0"
            If Not IsNumeric(Vl_Impostos_Mun) Then Vl_Impostos_Mun = "0"
            If Not IsNumeric(Nr_Aliq_Impostos_Mun) Then Nr_Aliq_Impostos_Mun = "0"

            Dim Ds_Obs_Rt As String = Trim(Ds_Obs)

            ' If the observation already carries either marker, the procedure stops, so running it
            ' twice does not add the text a second time.
            If Ds_Obs_Rt.IndexOf("Val Aprox dos Tributos") >= 0 Or Ds_Obs_Rt.IndexOf("Trib Aprox R$") >= 0 Then

                Exit Sub

            End If

            ' When the total and all three sphere amounts are zero or negative, nothing is
            ' written.
            If Vl_Impostos > 0 Or Vl_Impostos_Fed > 0 Or Vl_Impostos_Est > 0 Or Vl_Impostos_Mun > 0 Then

                ' Mode 2 uses only the total and its rate. If the total is 0 while a sphere amount
                ' is positive, no marker is added, and the check further down then skips the
                ' UPDATE.
                If Variaveis.Nr_Padrao_Lei_Transparencia = 2 Then

                    If Vl_Impostos > 0 Then

                        If Trim(Ds_Obs_Rt) = "" Then

                            ' Format "Standard" shows two decimals and the thousands separator of
                            ' the current culture. For example, a total of 12.5 at a rate of 3
                            ' gives "Val Aprox dos Tributos R$ 12.50 (3.00%)" under an
                            ' invariant-style culture.
                            Ds_Obs_Rt = "Val Aprox dos Tributos R$ " & Format(CDbl(Vl_Impostos), "Standard") & " (" & Format(CDbl(Nr_Aliq_Impostos), "Standard") & "%)"

                        Else

                            Ds_Obs_Rt = Ds_Obs_Rt & " Val Aprox dos Tributos R$ " & Format(CDbl(Vl_Impostos), "Standard") & " (" & Format(CDbl(Nr_Aliq_Impostos), "Standard") & "%)"

                        End If

                    End If

                Else

                    ' The per-sphere format starts with the prefix even if only the total is
                    ' positive. In that case the prefix is written with no amount after it.
                    If Trim(Ds_Obs_Rt) = "" Then

                        Ds_Obs_Rt = "Trib Aprox R$ "

                    Else

                        Ds_Obs_Rt = Ds_Obs_Rt & " Trib Aprox R$ "

                    End If

                    ' Example: federal 10, state 5 and municipal 0 give "Trib Aprox R$ 10.00
                    ' Federal e R$ 5.00 Estadual". Municipal is skipped because it is not greater
                    ' than zero.
                    If Vl_Impostos_Fed > 0 Then

                        Ds_Obs_Rt = Ds_Obs_Rt & Format(CDbl(Vl_Impostos_Fed), "Standard") & " Federal"

                    End If

                    If Vl_Impostos_Est > 0 Then

                        ' The " e R$ " joiner is added only when a previous amount is already in
                        ' the text. This is found by searching for the word that follows that
                        ' amount.
                        If Ds_Obs_Rt.IndexOf("Federal") >= 0 Then

                            Ds_Obs_Rt = Ds_Obs_Rt & " e R$ "

                        End If

                        Ds_Obs_Rt = Ds_Obs_Rt & Format(CDbl(Vl_Impostos_Est), "Standard") & " Estadual"

                    End If

                    If Vl_Impostos_Mun > 0 Then

                        ' The municipal amount is joined if either the federal amount or the state
                        ' amount came before it.
                        If Ds_Obs_Rt.IndexOf("Federal") >= 0 Or Ds_Obs_Rt.IndexOf("Estadual") >= 0 Then

                            Ds_Obs_Rt = Ds_Obs_Rt & " e R$ "

                        End If

                        Ds_Obs_Rt = Ds_Obs_Rt & Format(CDbl(Vl_Impostos_Mun), "Standard") & " Municipal"

                    End If

                End If

                ' The marker test is true only if one of the branches above added text. That is
                ' what decides whether the row is updated.
                If Ds_Obs_Rt.IndexOf("Val Aprox dos Tributos") >= 0 Or Ds_Obs_Rt.IndexOf("Trib Aprox R$") >= 0 Then

                    ' A source label is added only for modes 1 and 2, so any other nonzero mode
                    ' writes the text without a source.
                    Select Case Variaveis.Nr_Padrao_Lei_Transparencia

                        Case 1

                            Ds_Obs_Rt = Ds_Obs_Rt & " Fonte: IBPT"

                        Case 2

                            Ds_Obs_Rt = Ds_Obs_Rt & " Fonte: Própria"

                    End Select

                    ' Single quotes are doubled so the observation can sit inside a SQL string
                    ' literal. The row filter is the same launch and item pair that was read
                    ' above.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_FATURAMENTO_SERVICOS SET DS_INFO_ADICIONAL_NFE = '" & Replace(Ds_Obs_Rt, "'", "''") & "' WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ITEM = " & Cod_Item)

                End If

            End If

        Catch ex As Exception

            ' The error message includes the procedure name taken by reflection, so the log shows
            ' which of the two disclosure procedures failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Works like Lei_Transparencia_Servicos, but on TBL_NOTAS_FATURAMENTO_ITENS. It has one more
    ''' setting that can stop it, and it calls GravarMD5 after the write.
    ''' </summary>
    Public Sub Lei_Transparencia_Itens(ByVal Formulario As Form, Ds_Obs As String, Cod_Lancamento As String, Cod_Item As String)

        Dim Vl_Impostos As String = String.Empty
        Dim Nr_Aliq_Impostos As String = String.Empty
        Dim Vl_Impostos_Fed As String = String.Empty
        Dim Nr_Aliq_Impostos_Fed As String = String.Empty
        Dim Vl_Impostos_Est As String = String.Empty
        Dim Nr_Aliq_Impostos_Est As String = String.Empty
        Dim Vl_Impostos_Mun As String = String.Empty
        Dim Nr_Aliq_Impostos_Mun As String = String.Empty

        Try

            If Variaveis.Nr_Padrao_Lei_Transparencia = 0 Then

                'Não Emite OBS Lei Transparencia
                Exit Sub

            End If

            'Alterar a Observcao dos Itens 
            If Variaveis.Nr_Metodo_Gerar_Obs_Lei_Transparencia = 1 Then

                ' When the generation method is 1, item observations are left unchanged and the
                ' procedure returns before any query.
                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Lei Transparência."

            Dim Rst_Lei_Transparencia As New ADODB.Recordset
            Dim Sql_Lei_Transparencia As String = ""
            With Rst_Lei_Transparencia
                .ActiveConnection = ConexaoBd.CnBanco 'Altera a conexao em memoria em relacao ao Recordset
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            If Not IsNumeric(Cod_Lancamento) Or Not IsNumeric(Cod_Item) Then

                Exit Sub

            End If

            ' Same columns and filter as the service query, but on the item table.
            Sql_Lei_Transparencia = " SELECT DS_INFO_ADICIONAL_NFE, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL, VL_TRIBUTOS_NF_FEDERAL, NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL,  VL_TRIBUTOS_NF_MUNICIPAL, NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL, VL_TRIBUTOS_NF_ESTADUAL FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ITEM = " & Cod_Item

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, Rst_Lei_Transparencia, Sql_Lei_Transparencia)
            Sql_Lei_Transparencia = String.Empty

            If Rst_Lei_Transparencia.RecordCount > 0 Then

                If Not IsDBNull(Rst_Lei_Transparencia.Fields("DS_INFO_ADICIONAL_NFE").Value) = True Then

                    Ds_Obs = Trim(Rst_Lei_Transparencia.Fields("DS_INFO_ADICIONAL_NFE").Value)

                End If

                Vl_Impostos = Convert.ToString(Rst_Lei_Transparencia.Fields("VL_TRIBUTOS_NF").Value)
                Nr_Aliq_Impostos = Convert.ToString(Rst_Lei_Transparencia.Fields("NR_ALIQUOTA_TRIBUTOS_NF").Value)
                Vl_Impostos_Fed = Convert.ToString(Rst_Lei_Transparencia.Fields("VL_TRIBUTOS_NF_FEDERAL").Value)
                Nr_Aliq_Impostos_Fed = Convert.ToString(Rst_Lei_Transparencia.Fields("NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL").Value)
                Vl_Impostos_Est = Convert.ToString(Rst_Lei_Transparencia.Fields("VL_TRIBUTOS_NF_ESTADUAL").Value)
                Nr_Aliq_Impostos_Est = Convert.ToString(Rst_Lei_Transparencia.Fields("NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL").Value)
                Vl_Impostos_Mun = Convert.ToString(Rst_Lei_Transparencia.Fields("VL_TRIBUTOS_NF_MUNICIPAL").Value)
                Nr_Aliq_Impostos_Mun = Convert.ToString(Rst_Lei_Transparencia.Fields("NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL").Value)

            End If

            Rst_Lei_Transparencia.Close()
            Rst_Lei_Transparencia = Nothing

            If Not IsNumeric(Cod_Item) Then

                Exit Sub

            End If

            If Not IsNumeric(Cod_Lancamento) Then

                Exit Sub

            End If

            If Not IsNumeric(Vl_Impostos) Then Vl_Impostos = "0"
            If Not IsNumeric(Nr_Aliq_Impostos) Then Nr_Aliq_Impostos = "0"
            If Not IsNumeric(Vl_Impostos_Fed) Then Vl_Impostos_Fed = "0"
            If Not IsNumeric(Nr_Aliq_Impostos_Fed) Then Nr_Aliq_Impostos_Fed = "0"
            If Not IsNumeric(Vl_Impostos_Est) Then Vl_Impostos_Est = "0"
            If Not IsNumeric(Nr_Aliq_Impostos_Est) Then Nr_Aliq_Impostos_Est = "0"
            If Not IsNumeric(Vl_Impostos_Mun) Then Vl_Impostos_Mun = "0"
            If Not IsNumeric(Nr_Aliq_Impostos_Mun) Then Nr_Aliq_Impostos_Mun = "0"

            Dim Ds_Obs_Rt As String = Trim(Ds_Obs)

            If Ds_Obs_Rt.IndexOf("Val Aprox dos Tributos") >= 0 Or Ds_Obs_Rt.IndexOf("Trib Aprox R$") >= 0 Then

                Exit Sub

            End If

            ' The text is built in the same way as the service version, including the single-total
            ' format for mode 2 and the per-sphere joining for other modes.
            If Vl_Impostos > 0 Or Vl_Impostos_Fed > 0 Or Vl_Impostos_Est > 0 Or Vl_Impostos_Mun > 0 Then

                If Variaveis.Nr_Padrao_Lei_Transparencia = 2 Then

                    If Vl_Impostos > 0 Then

                        If Trim(Ds_Obs_Rt) = "" Then

                            Ds_Obs_Rt = "Val Aprox dos Tributos R$ " & Format(CDbl(Vl_Impostos), "Standard") & " (" & Format(CDbl(Nr_Aliq_Impostos), "Standard") & "%)"

                        Else

                            Ds_Obs_Rt = Ds_Obs_Rt & " Val Aprox dos Tributos R$ " & Format(CDbl(Vl_Impostos), "Standard") & " (" & Format(CDbl(Nr_Aliq_Impostos), "Standard") & "%)"

                        End If

                    End If

                Else

                    If Trim(Ds_Obs_Rt) = "" Then

                        Ds_Obs_Rt = "Trib Aprox R$ "

                    Else

                        Ds_Obs_Rt = Ds_Obs_Rt & " Trib Aprox R$ "

                    End If

                    If Vl_Impostos_Fed > 0 Then

                        Ds_Obs_Rt = Ds_Obs_Rt & Format(CDbl(Vl_Impostos_Fed), "Standard") & " Federal"

                    End If

                    If Vl_Impostos_Est > 0 Then

                        If Ds_Obs_Rt.IndexOf("Federal") >= 0 Then

                            Ds_Obs_Rt = Ds_Obs_Rt & " e R$ "

                        End If

                        Ds_Obs_Rt = Ds_Obs_Rt & Format(CDbl(Vl_Impostos_Est), "Standard") & " Estadual"

                    End If

                    If Vl_Impostos_Mun > 0 Then

                        If Ds_Obs_Rt.IndexOf("Federal") >= 0 Or Ds_Obs_Rt.IndexOf("Estadual") >= 0 Then

                            Ds_Obs_Rt = Ds_Obs_Rt & " e R$ "

                        End If

                        Ds_Obs_Rt = Ds_Obs_Rt & Format(CDbl(Vl_Impostos_Mun), "Standard") & " Municipal"

                    End If

                End If

                If Ds_Obs_Rt.IndexOf("Val Aprox dos Tributos") >= 0 Or Ds_Obs_Rt.IndexOf("Trib Aprox R$") >= 0 Then

                    Select Case Variaveis.Nr_Padrao_Lei_Transparencia

                        Case 1

                            Ds_Obs_Rt = Ds_Obs_Rt & " Fonte: IBPT"

                        Case 2

                            Ds_Obs_Rt = Ds_Obs_Rt & " Fonte: Própria"

                    End Select

                    ' Only the row given by the launch and item codes is rewritten.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET DS_INFO_ADICIONAL_NFE = '" & Replace(Ds_Obs_Rt, "'", "''") & "' WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ITEM = " & Cod_Item)

                    ' GravarMD5 gets the same row filter and table name right after the UPDATE, so
                    ' it runs only when a row was actually rewritten.
                    GravarMD5(String.Format("CD_LANCAMENTO = {0} AND CD_ITEM = {1}", Cod_Lancamento, Cod_Item), "TBL_NOTAS_FATURAMENTO_ITENS", "")

                End If

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Origem 0 stands for quotes and 1 for orders, as the case comments say. Any other value does
    ''' nothing.
    ''' </summary>
    Public Sub Verifica_Importa_Obs_Item(ByVal Formulario As Form, ByVal Origem As Long)

        Try

            Select Case Origem

                Case 0 'Orcamento

                    ' The branch where the export flag is true is empty, so observations are kept.
                    ' Only a false flag clears them.
                    If Variaveis.X_Exportar_Obs_Item_Orcamento = True Then

                    Else

                        frm_Principal.st_Status.Text = "Aguarde... Limpando Observações Item."

                        ' Sets DS_OBS to NULL on every import row of the current user. Rows that
                        ' belong to other users are not touched.
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_IMPORTAR_LANCAMENTOS SET DS_OBS = NULL WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario)

                    End If

                Case 1 'Pedidos

                    If Variaveis.X_Exportar_Obs_Item_Pedido = True Then

                    Else

                        frm_Principal.st_Status.Text = "Aguarde... Limpando Observações Item."

                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_IMPORTAR_LANCAMENTOS SET DS_OBS = NULL WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario)

                    End If

            End Select

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the lot has date validation turned on and its due date is earlier
    ''' than the server's date and time. In that case it also shows a warning to the user.
    ''' </summary>
    Public Function Verifica_Lote_Vencido(ByVal Cd_Lote As String) As Boolean

        Try

            ' A non-numeric lot code is not treated as expired, and nothing is queried.
            If Not IsNumeric(Cd_Lote) Then

                Return False

            End If

            ' If the flag field cannot be converted to Boolean, for example when it is null, the
            ' exception goes to the Catch and the result is False.
            If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_VALIDAR_DT_VENCIMENTO", "TBL_LOTES", "CD_LOTE = " & Cd_Lote, "", "", False)) = True Then

                ' The date comes from the server and not from the local clock. With a due date of
                ' the 10th and a server date of the 11th, the lot counts as expired.
                If CDate(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DT_VENCIMENTO", "TBL_LOTES", "CD_LOTE = " & Cd_Lote, "", "", False)) < Busca_DataHora_Servidor(1) = True Then

                    MsgBox("Lote Informado Está Vencido.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    Return True

                End If

            End If

            Return False

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)

            ' A failed lookup counts as "not expired", so callers continue as if the lot were
            ' valid.
            Return False

        End Try

    End Function

End Module
