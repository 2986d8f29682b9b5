' Builds the SQL for two record types of a fiscal export from point-of-sale coupons, and handles
' entry of the inventory date. Both query builders read the same form fields when they are called.
' The company and branch codes must parse as integers, and the start and end dates bound the
' coupon dates on both ends. Record 61 gives one total row per day, model, series and ICMS rate.
' Record 61R gives one row per year, month, product and rate. The helpers normalise numeric codes
' and force numbers to six digits.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Text

Partial Public Class frm_Exportar_Sintegra
    Inherits System.Windows.Forms.Form

#Region "Data Para Inventário"

    Private Sub txt_DtInventario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInventario.GotFocus
        Call ComFocus(txt_DtInventario, "Data para o Inventário.", 0)
    End Sub

    Private Sub txt_DtInventario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInventario.LostFocus
        Call SemFocus(txt_DtInventario, 1)
    End Sub

    Private Sub txt_DtInventario_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInventario.KeyPress
        ' Each typed key is swapped for the character whose code Numeros returns for the typed
        ' key's code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInventario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInventario.Validating
        Try
            ' When the text equals txt_DescCampo, validation stops here and focus may leave the
            ' box.
            If txt_DtInventario.Text = txt_DescCampo Then
                Exit Sub
            End If
            ' An empty box clears its error mark with an empty message. A non-empty one that
            ' Format_Data rejects sets Cancel, which keeps focus in the box.
            If Trim(txt_DtInventario.Text) <> "" Then
                If Not Format_Data(txt_DtInventario, txt_DtInventario.Text) Then
                    e.Cancel = True
                End If
            Else
                Call Provider_Erro(ErrorProvider, txt_DtInventario, "")
            End If

        Catch ex As Exception
            ' Cancel is not set on this path, so a thrown error is reported and focus still moves
            ' on.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Registro 10"

#End Region

#Region "Registro 11"

#End Region

#Region "Registro 50"

#End Region

#Region "Registro 51"

#End Region

#Region "Registro 54"

#End Region

#Region "Registro 75"

#End Region

#Region "Registro 61"
    Private Function ObterConsultaRegistro61() As String
        Dim consulta As New StringBuilder

        consulta.AppendLine("SELECT CAST(TBL_PDV.DT_CUPOM_FISCAL AS DATE) AS DATAEMISSAO, TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SINTEGRA AS MODELO, TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.NR_SERIE_DANFE AS SERIE,")
        consulta.AppendLine("MIN(TBL_PDV.NR_CUPOM_FISCAL) AS NUMEROINICIAL, MAX(TBL_PDV.NR_CUPOM_FISCAL) AS NUMEROFINAL, SUM(TBL_PDV_ITENS.VL_TOTAL) AS VALORTOTAL,")
        consulta.AppendLine("SUM(TBL_PDV_ITENS.VL_BASE_ICMS) AS BASECALCULOICMS, SUM(TBL_PDV_ITENS.VL_ICMS) AS VALORICMS,")
        ' Items coded 'I' or 'N' add to the exempt total and items coded 'F' add to the other
        ' total. Any other code counts only in VALORTOTAL.
        consulta.AppendLine("SUM(CASE WHEN (TBL_PDV_ITENS.NR_SITTRIBUTARIA_ECF = 'I' OR TBL_PDV_ITENS.NR_SITTRIBUTARIA_ECF = 'N') THEN TBL_PDV_ITENS.VL_TOTAL ELSE 0 END) AS VALORISENTA,")
        consulta.AppendLine("SUM(CASE WHEN TBL_PDV_ITENS.NR_SITTRIBUTARIA_ECF = 'F' THEN TBL_PDV_ITENS.VL_TOTAL ELSE 0 END) AS VALOROUTRAS, TBL_PDV_ITENS.AL_ICMS")
        consulta.AppendLine("FROM TBL_PDV")
        consulta.AppendLine("INNER JOIN TBL_PDV_ITENS ON TBL_PDV_ITENS.CD_PDV = TBL_PDV.CD_PDV")
        consulta.AppendLine("INNER JOIN TBL_PDV_IMPRESSORAS ON TBL_PDV_IMPRESSORAS.CD_IMPRESSORA = TBL_PDV.CD_IMPRESSORA")
        consulta.AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS ON TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE = TBL_PDV_IMPRESSORAS.CD_SERIE_NFCE")
        ' Only coupons with status 2 for the chosen company and branch are taken. If the formatted
        ' end date ends in T00:00:00, it becomes T23:59:59, so coupons from the whole last day
        ' match.
        consulta.AppendLine(String.Format("WHERE TBL_PDV.CD_STATUS = 2 AND TBL_PDV.CD_EMPRESA = {0} AND TBL_PDV.CD_FILIAL = {1} AND DT_CUPOM_FISCAL >= '{2}' AND DT_CUPOM_FISCAL <= '{3}'", CodigoNumerico(txt_Empresa.Text), CodigoNumerico(txt_Filial.Text), FormartarDataUniversalHora(txt_DtInicial.Text), FormartarDataUniversalHora(txt_DtFinal.Text).Replace("T00:00:00", "T23:59:59")))
        ' Grouping by rate as well as by day splits a day into one row per ICMS rate. Each row has
        ' its own lowest and highest coupon number.
        consulta.AppendLine("GROUP BY CAST(TBL_PDV.DT_CUPOM_FISCAL AS DATE), TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SINTEGRA, TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.NR_SERIE_DANFE, TBL_PDV_ITENS.AL_ICMS")

        Return consulta.ToString
    End Function

#End Region

#Region "Registro 61R"
    Private Function ObterConsultaRegistro61R() As String
        Dim consulta As New StringBuilder

        ' Uses the same filter as record 61, but sums per calendar month and product.
        ' VALORUNITARIO holds the month's summed line totals.
        consulta.AppendLine("SELECT YEAR(TBL_PDV.DT_CUPOM_FISCAL) as ANO, MONTH(TBL_PDV.DT_CUPOM_FISCAL) AS MES, TBL_PDV_ITENS.CD_MATERIAL AS CODIGOPRODUTO, SUM(TBL_PDV_ITENS.NR_QUANTIDADE) AS QUANTIDADE,")
        consulta.AppendLine("SUM(TBL_PDV_ITENS.VL_TOTAL) AS VALORUNITARIO, SUM(TBL_PDV_ITENS.VL_BASE_ICMS) AS BASECALCULO, TBL_PDV_ITENS.AL_ICMS AS ALIQUOTAPRODUTO")
        consulta.AppendLine("FROM TBL_PDV")
        consulta.AppendLine("INNER JOIN TBL_PDV_ITENS ON TBL_PDV_ITENS.CD_PDV = TBL_PDV.CD_PDV")
        ' The coupons of the tills with an NFC-e series, as record 61 takes them.
        consulta.AppendLine("INNER JOIN TBL_PDV_IMPRESSORAS ON TBL_PDV_IMPRESSORAS.CD_IMPRESSORA = TBL_PDV.CD_IMPRESSORA")
        consulta.AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS ON TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE = TBL_PDV_IMPRESSORAS.CD_SERIE_NFCE")
        consulta.AppendLine(String.Format("WHERE TBL_PDV.CD_STATUS = 2 AND TBL_PDV.CD_EMPRESA = {0} AND TBL_PDV.CD_FILIAL = {1} AND DT_CUPOM_FISCAL >= '{2}' AND DT_CUPOM_FISCAL <= '{3}'", CodigoNumerico(txt_Empresa.Text), CodigoNumerico(txt_Filial.Text), FormartarDataUniversalHora(txt_DtInicial.Text), FormartarDataUniversalHora(txt_DtFinal.Text).Replace("T00:00:00", "T23:59:59")))
        consulta.AppendLine("GROUP BY YEAR(TBL_PDV.DT_CUPOM_FISCAL), MONTH(TBL_PDV.DT_CUPOM_FISCAL), TBL_PDV_ITENS.CD_MATERIAL, TBL_PDV_ITENS.AL_ICMS")

        Return consulta.ToString
    End Function

#End Region

#Region "Registro 70"

#End Region

#Region "Registro 71"

#End Region

#Region "Registro 74"

#End Region

#Region "Registro 74R"

#End Region

#Region "Registro 90"

#End Region

#Region "Auxiliares"

    Private Function CodigoNumerico(texto As String) As String
        ' Parsing and reprinting drops surrounding spaces and leading zeros, so " 007" gives "7".
        ' Empty or non-numeric text throws, so no query text is returned for it.
        Return Long.Parse(texto, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

    Private Function ValidarPosicaoNumero(numero As String) As String
        If numero.Length > 6 Then
            ' Longer strings keep their last six characters, so "1234567" gives "234567". Shorter
            ' ones are zero-padded on the left, so "42" gives "000042".
            numero = numero.Substring(numero.Length - 6, 6)
        Else
            numero = numero.PadLeft(6, "0"c)
        End If

        Return numero
    End Function

#End Region

End Class
