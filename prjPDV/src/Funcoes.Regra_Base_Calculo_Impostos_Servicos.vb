' Evaluates tax rule expressions held as text in the database and stores the results.
' Get_Regra_Base_Calculo_Impostos_Servicos reads three rule texts for one service invoice line,
' runs them as column expressions in a SELECT on that same line, and writes each positive result
' back with an UPDATE. Get_Calculo_SQL runs a single expression the same way and returns it as
' formatted text. Both use one ADODB Recordset, opened through Abrir_RecordSet, and report
' failures through Trata_Erros rather than throwing.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing.Printing

Imports Pririro.Fiscal
Imports ADODB
Imports jalneMex

Partial Module Funcoes

    Public Sub Get_Regra_Base_Calculo_Impostos_Servicos(ByVal Cod_Lancamento As String, ByVal Cod_ID As String)
        Dim Ds_ISS As String = ""
        Dim Ds_INSS As String = ""
        Dim Ds_VL_ISS As String = ""
        Dim RsRegraBaseCalculo As New ADODB.Recordset
        Try
            Dim SQL As String = ""
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Base Cálculo ISS."
            With RsRegraBaseCalculo
                .ActiveConnection = ConexaoBd.CnBanco
                ' Cursor location 3 is adUseClient, which makes RecordCount hold the real row
                ' count for the checks below.
                .CursorLocation = 3
                If .State = 1 Then .Close()
                SQL = "SELECT DS_REGRA_BASE_ISS, DS_REGRA_BASE_INSS, DS_REGRA_VALOR_ISS FROM DBO.SEL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RsRegraBaseCalculo, SQL)
                SQL = String.Empty
                If .RecordCount > 0 Then
                    ' Every "@" is removed from each rule text before that text is placed into the
                    ' SELECT list.
                    If Not IsDBNull(!DS_REGRA_BASE_ISS.Value) Then Ds_ISS = Replace(!DS_REGRA_BASE_ISS.Value, "@", "")
                    If Not IsDBNull(!DS_REGRA_BASE_INSS.Value) Then Ds_INSS = Replace(!DS_REGRA_BASE_INSS.Value, "@", "")
                    If Not IsDBNull(!DS_REGRA_VALOR_ISS.Value) Then Ds_VL_ISS = Replace(!DS_REGRA_VALOR_ISS.Value, "@", "")

                    ' An empty or null rule becomes "0", so the SELECT stays valid and that column
                    ' evaluates to 0, which the > 0 checks below then skip.
                    If Trim(Ds_ISS) = "" Then Ds_ISS = "0"
                    If Trim(Ds_INSS) = "" Then Ds_INSS = "0"
                    If Trim(Ds_VL_ISS) = "" Then Ds_VL_ISS = "0"

                    ' The same Recordset is reused, so it must be closed before it is opened with
                    ' the evaluation query.
                    If .State = 1 Then .Close()
                    ' Because the rule texts are spliced in as column expressions, the database
                    ' computes them against the columns of this invoice line.
                    SQL = "SELECT " & Ds_ISS & " AS VL_BASE_ISS, " & Ds_INSS & " AS VL_BASE_INSS, " & Ds_VL_ISS & " AS VL_ISS FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RsRegraBaseCalculo, SQL)
                    SQL = String.Empty
                    If .RecordCount > 0 Then
                        ' Each of the three columns is handled on its own. A result that is
                        ' non-numeric, zero or negative leaves the stored value as it was.
                        If IsNumeric(!VL_BASE_ISS.Value) Then
                            If CDbl(!VL_BASE_ISS.Value) > 0 Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Base Cálculo ISS - Regra."
                                ' The comma is swapped for a dot so the SQL literal is valid under
                                ' a comma-decimal culture. For example, 1234,5 is sent as 1234.5.
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_SERVICOS SET VL_BASE_ISS = " & Replace(CDbl(!VL_BASE_ISS.Value), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID)
                            End If
                        End If
                        If IsNumeric(!VL_BASE_INSS.Value) Then
                            If CDbl(!VL_BASE_INSS.Value) > 0 Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Base Cálculo INSS - Regra."
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_SERVICOS SET VL_BASE_INSS = " & Replace(CDbl(!VL_BASE_INSS.Value), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID)
                            End If
                        End If
                        If IsNumeric(!VL_ISS.Value) Then
                            If CDbl(!VL_ISS.Value) > 0 Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor ISS - Regra."
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_SERVICOS SET VL_ISS = " & Replace(CDbl(!VL_ISS.Value), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID)
                            End If
                        End If
                    End If
                End If
                If RsRegraBaseCalculo.State = 1 Then RsRegraBaseCalculo.Close()
                RsRegraBaseCalculo = Nothing

            End With
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Errors are logged and not rethrown, so updates made before the failure stay in
            ' place.
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        Finally
            If RsRegraBaseCalculo IsNot Nothing AndAlso RsRegraBaseCalculo.State = 1 Then RsRegraBaseCalculo.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Evaluates Ds_Dados as a SELECT expression with no FROM clause. The result is formatted with
    ''' "Standard", which uses the current culture: 1234.5 becomes "1.234,50" under pt-BR.
    ''' </summary>
    Public Function Get_Calculo_SQL(ByVal Ds_Dados As String) As String
        Dim SQL As String = ""
        Dim vRetorno As String = ""
        Dim R As New ADODB.Recordset
        Try
            With R
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = 3

                SQL = "SELECT " & Ds_Dados & " AS VALOR"
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", R, SQL)
                SQL = String.Empty

                ' A null result makes CDbl throw, so the Catch handler runs and the function
                ' returns "".
                If .RecordCount > 0 Then vRetorno = Format(CDbl(!VALOR.Value), "Standard") Else vRetorno = ""

                .Close()
            End With
            R = Nothing
            Return vRetorno
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & _
                        "Comando: " & SQL, "", Nothing)
            Return vRetorno
        Finally
            If R IsNot Nothing AndAlso R.State = 1 Then R.Close()
        End Try
    End Function

End Module
