' Builds a day-by-day stock history for one product and branch. Rows read from
' BASF_TMP_PRODUCTSTOCK are copied into TMP_BASF_PRODUCTSTOCK, and each day with no movement
' between the initial date and the earlier of the final date and now gets a copy of the last known
' quantities and costs. VerificaMovimentacaoBasf walks the source rows in date order, keeps the
' latest values in local variables, and hands each INSERT string to ConexaoBancoExecutar, which
' runs it on CnBanco. Rows dated before the initial date are not copied; they only seed the
' opening balance. Errors go to Trata_Erros with the method and form names.
Imports ADODB
Imports System.Reflection
Imports nMivorio.Tools
Imports nMivorio.Utils.StringExtensions
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' codigoProduto has no declared type, so it is an Object. It is concatenated with "" before
    ''' quote doubling, so Nothing becomes an empty code in the filter.
    ''' </summary>
    Private Sub VerificaMovimentacaoBasf(ByVal codigoProduto)
        Dim rsBasf As ADODB.Recordset = Nothing
        Try
            st_Status.Text = "Aguarde... Verificando Movimentação Produto: " & codigoProduto & "."
            ' Lets the status text repaint before the long run of inserts blocks the UI thread.
            Application.DoEvents()

            ' The end of the fill is the earlier of the typed final date and the current moment.
            ' Example: a final date in the future leaves dtFim at now, including the time of day.
            Dim dtFim As DateTime = DateTime.Now
            If DateTime.Compare(CDate(txt_DtFinal.Text), dtFim) < 0 Then
                dtFim = CDate(txt_DtFinal.Text)
            End If
            ' DtIni is the day cursor. It starts at the initial date, read with the dd/MM/yyyy
            ' pattern, and moves forward one day per inserted row.
            Dim DtIni As Date = txt_DtInicial.Text.ToDateTime("dd/MM/yyyy")
            Dim codi_pro As String = String.Empty
            Dim codi_rev As String = String.Empty
            Dim codi_fab As String = String.Empty
            Dim desc_pro As String = String.Empty
            Dim unid_pro As String = String.Empty
            Dim barr_pro As String = String.Empty
            ' Quantities and costs start as "0.0". Filler days written before any source row has
            ' been seen therefore carry zero balances.
            Dim qtdi_pro As String = "0.0"
            Dim qttr_pro As String = "0.0"
            Dim qtbl_pro As String = "0.0"
            Dim cmed_pro As String = "0.0"
            Dim cuen_pro As String = "0.0"
            Dim qtde_pro As String = "0.0"
            Dim lote_pro As String = String.Empty
            ' primeiroRegistro stays True until the first row on or after the initial date has
            ' been written. The gap check below treats that row differently.
            Dim primeiroRegistro As Boolean = True

            rsBasf = New ADODB.Recordset
            With rsBasf
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If .State = 1 Then .Close()
                ' Quotes in the product and branch codes are doubled. DATE_PRO has only an upper
                ' bound, so rows before the initial date also come back to seed the opening
                ' balance. The ORDER BY on DATE_PRO is required because the day cursor only moves
                ' forward.
                .Open("SELECT * FROM BASF_TMP_PRODUCTSTOCK " & _
                      $"WHERE CODI_PRO = '{Replace(codigoProduto & "", "'", "''")}' " & _
                      $"  AND CODI_REV = '{Replace(txt_Filial.Text, "'", "''")}' " & _
                      $"  AND DATE_PRO <= CONVERT(DATETIME, '{txt_DtFinal.Text.DataBrFormatoSql()}', 120) " & _
                      "ORDER BY CODI_PRO, DATE_PRO", , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                ' The client cursor makes RecordCount a real count. With zero rows nothing is
                ' written, not even the trailing fill.
                If .RecordCount > 0 Then
                    .MoveFirst()
                    Do While Not .EOF
                        ' Rows dated before the initial date take the Else branch, which only
                        ' updates the carried values.
                        If DateTime.Compare(CDate(.Fields("date_pro").Value), txt_DtInicial.Text) >= 0 Then
                            ' For the first in-range row the gap test is against DtIni itself. For
                            ' later rows it is against DtIni plus one, so consecutive days and
                            ' same-day rows trigger no fill. Example: previous row 03/03, current
                            ' 06/03; 06/03 > 04/03 triggers a fill.
                            If DateTime.Compare(CDate(.Fields("date_pro").Value), DtIni.AddDays(If(primeiroRegistro, 0, 1))) > 0 Then
                                ' The first fill restarts at the initial date rather than at a
                                ' pre-range row's date. Filler days never fall before the
                                ' requested period.
                                If primeiroRegistro Then
                                    DtIni = txt_DtInicial.Text.ToDateTime("dd/MM/yyyy")
                                Else
                                    DtIni = DtIni.AddDays(1)
                                End If

                                ' Writes one filler row per missing day until the cursor reaches
                                ' the current row's date. Example: initial 01/03, a pre-range row
                                ' with quantity 10, and the first in-range row on 03/03 give
                                ' filler rows for 01/03 and 02/03 with quantity 10.
                                Do Until DateTime.Compare(CDate(.Fields("date_pro").Value), DtIni) <= 0
                                    ' In filler rows the identity and description columns come
                                    ' from the current row, and the quantities and costs come from
                                    ' the carried variables. Commas become dots so the numbers
                                    ' parse as SQL decimals whatever the locale. CD_MATERIAL and
                                    ' DS_CODI_PRO both receive codi_pro, and CD_FILIAL and
                                    ' DS_CODI_REV both receive codi_rev.
                                    Call ConexaoBancoExecutar(" INSERT INTO dbo.TMP_BASF_PRODUCTSTOCK " & _
                                                    "(CD_MATERIAL, " & _
                                                    "CD_FILIAL, " & _
                                                    "DS_CODI_REV, " & _
                                                    "DS_CODI_FAB, " & _
                                                    "DS_CODI_PRO, " & _
                                                    "DS_DESC_PRO, " & _
                                                    "DS_UNID_PRO, " & _
                                                    "DS_BARR_PRO, " & _
                                                    "DT_DATE_PRO, " & _
                                                    "DS_LOTE_PRO, " & _
                                                    "NR_QTDI_PRO, " & _
                                                    "NR_QTTR_PRO, " & _
                                                    "NR_QTBL_PRO, " & _
                                                    "VL_CMED_PRO, " & _
                                                    "VL_CUEN_PRO, " & _
                                                    "NR_QTDE_PRO) " & _
                                                    " VALUES (" & _
                                                            "'" & Replace(.Fields("codi_pro").Value & "", "'", "''") & "', " & _
                                                                 "'" & Replace(.Fields("codi_rev").Value & "", "'", "''") & "', " & _
                                                                      "'" & Replace(.Fields("codi_rev").Value & "", "'", "''") & "', " & _
                                                                      "'" & Replace(.Fields("codi_fab").Value & "", "'", "''") & "', " & _
                                                                      "'" & Replace(.Fields("codi_pro").Value & "", "'", "''") & "', " & _
                                                                      "'" & Replace(.Fields("desc_pro").Value & "", "'", "''") & "', " & _
                                                                      "'" & Replace(.Fields("unid_pro").Value & "", "'", "''") & "', " & _
                                                                      "'" & Replace(.Fields("barr_pro").Value & "", "'", "''") & "', " & _
                                                                      "CONVERT(DATETIME, '" & Format(DtIni, "yyyy-MM-dd") & "', 120), " & _
                                                                      "'" & Replace(.Fields("lote_pro").Value & "", "'", "''") & "', " & _
                                                        "" & Replace(qtdi_pro, ",", ".") & ", " & _
                                                        "" & Replace(qttr_pro, ",", ".") & ", " & _
                                                        "" & Replace(qtbl_pro, ",", ".") & ", " & _
                                                        "" & Replace(cmed_pro, ",", ".") & ", " & _
                                                        "" & Replace(cuen_pro, ",", ".") & ", " & _
                                                        "" & Replace(qtde_pro, ",", ".") & ")")

                                    DtIni = DtIni.AddDays(1)
                                Loop
                            End If

                            ' The source row itself is copied with its own date and values. A null
                            ' quantity or cost field makes CStr throw, which ends the run through
                            ' the Catch.
                            Call ConexaoBancoExecutar(" INSERT INTO dbo.TMP_BASF_PRODUCTSTOCK " & _
                                            "(CD_MATERIAL, " & _
                                            "CD_FILIAL, " & _
                                            "DS_CODI_REV, " & _
                                            "DS_CODI_FAB, " & _
                                            "DS_CODI_PRO, " & _
                                            "DS_DESC_PRO, " & _
                                            "DS_UNID_PRO, " & _
                                            "DS_BARR_PRO, " & _
                                            "DT_DATE_PRO, " & _
                                            "DS_LOTE_PRO, " & _
                                            "NR_QTDI_PRO, " & _
                                            "NR_QTTR_PRO, " & _
                                            "NR_QTBL_PRO, " & _
                                            "VL_CMED_PRO, " & _
                                            "VL_CUEN_PRO, " & _
                                            "NR_QTDE_PRO) " & _
                                            " VALUES (" & _
                                                    "'" & Replace(.Fields("codi_pro").Value & "", "'", "''") & "', " & _
                                                         "'" & Replace(.Fields("codi_rev").Value & "", "'", "''") & "', " & _
                                                              "'" & Replace(.Fields("codi_rev").Value & "", "'", "''") & "', " & _
                                                              "'" & Replace(.Fields("codi_fab").Value & "", "'", "''") & "', " & _
                                                              "'" & Replace(.Fields("codi_pro").Value & "", "'", "''") & "', " & _
                                                              "'" & Replace(.Fields("desc_pro").Value & "", "'", "''") & "', " & _
                                                              "'" & Replace(.Fields("unid_pro").Value & "", "'", "''") & "', " & _
                                                              "'" & Replace(.Fields("barr_pro").Value & "", "'", "''") & "', " & _
                                                              "CONVERT(DATETIME, '" & Format(CDate(.Fields("date_pro").Value), "yyyy-MM-dd") & "', 120), " & _
                                                              "'" & Replace(.Fields("lote_pro").Value & "", "'", "''") & "', " & _
                                                "" & Replace(CStr(.Fields("qtdi_pro").Value), ",", ".") & ", " & _
                                                "" & Replace(CStr(.Fields("qttr_pro").Value), ",", ".") & ", " & _
                                                "" & Replace(CStr(.Fields("qtbl_pro").Value), ",", ".") & ", " & _
                                                "" & Replace(CStr(.Fields("cmed_pro").Value), ",", ".") & ", " & _
                                                "" & Replace(CStr(.Fields("cuen_pro").Value), ",", ".") & ", " & _
                                                "" & Replace(CStr(.Fields("qtde_pro").Value), ",", ".") & ")")

                            ' After the row is written, its date becomes the cursor and its values
                            ' become the balance carried into later filler days.
                            DtIni = CDate(.Fields("date_pro").Value)
                            qtdi_pro = CStr(.Fields("qtdi_pro").Value)
                            qttr_pro = CStr(.Fields("qttr_pro").Value)
                            qtbl_pro = CStr(.Fields("qtbl_pro").Value)
                            cmed_pro = CStr(.Fields("cmed_pro").Value)
                            cuen_pro = CStr(.Fields("cuen_pro").Value)
                            qtde_pro = CStr(.Fields("qtde_pro").Value)
                            codi_pro = CStr(.Fields("codi_pro").Value)
                            codi_rev = CStr(.Fields("codi_rev").Value)
                            codi_fab = CStr(.Fields("codi_fab").Value)
                            desc_pro = CStr(.Fields("desc_pro").Value)
                            unid_pro = CStr(.Fields("unid_pro").Value)
                            ' A null barcode or lot keeps the value carried from an earlier row,
                            ' or empty if none was seen.
                            If Not IsDBNull(.Fields("barr_pro").Value) Then
                                barr_pro = CStr(.Fields("barr_pro").Value)
                            End If
                            If Not IsDBNull(.Fields("lote_pro").Value) Then
                                lote_pro = CStr(.Fields("lote_pro").Value)
                            End If

                            ' From here on, gaps are measured from the day after the last written
                            ' row.
                            primeiroRegistro = False
                        Else
                            ' A pre-range row only updates the carried date and values. The last
                            ' one before the initial date becomes the opening balance.
                            DtIni = CDate(.Fields("date_pro").Value)
                            qtdi_pro = CStr(.Fields("qtdi_pro").Value)
                            qttr_pro = CStr(.Fields("qttr_pro").Value)
                            qtbl_pro = CStr(.Fields("qtbl_pro").Value)
                            cmed_pro = CStr(.Fields("cmed_pro").Value)
                            cuen_pro = CStr(.Fields("cuen_pro").Value)
                            qtde_pro = CStr(.Fields("qtde_pro").Value)
                            codi_pro = CStr(.Fields("codi_pro").Value)
                            codi_rev = CStr(.Fields("codi_rev").Value)
                            codi_fab = CStr(.Fields("codi_fab").Value)
                            desc_pro = CStr(.Fields("desc_pro").Value)
                            unid_pro = CStr(.Fields("unid_pro").Value)
                            If Not IsDBNull(.Fields("barr_pro").Value) Then
                                barr_pro = CStr(.Fields("barr_pro").Value)
                            End If
                            If Not IsDBNull(.Fields("lote_pro").Value) Then
                                lote_pro = CStr(.Fields("lote_pro").Value)
                            End If
                        End If

                        .MoveNext()
                    Loop

                    ' Trailing fill runs only if at least one day remains after the cursor up to
                    ' dtFim. Example: last row 03/03 with dtFim 05/03 writes 04/03 and 05/03.
                    If DateTime.Compare(dtFim, DtIni.AddDays(1)) >= 0 Then
                        ' If every row was before the initial date, the cursor is still on a
                        ' pre-range date. The fill then starts at the initial date, so the whole
                        ' period repeats the last pre-range balance.
                        If DtIni < CDate(txt_DtInicial.Text) Then
                            DtIni = txt_DtInicial.Text.ToDateTime("dd/MM/yyyy")
                        Else
                            DtIni = DtIni.AddDays(1)
                        End If

                        ' The comparison is inclusive of dtFim. When dtFim is now, today's
                        ' midnight is not after it, so today gets a row.
                        Do While DateTime.Compare(dtFim, DtIni) >= 0
                            ' Every column here comes from the carried variables, since the
                            ' recordset is already past its last row.
                            Call ConexaoBancoExecutar(" INSERT INTO dbo.TMP_BASF_PRODUCTSTOCK " & _
                                        "(CD_MATERIAL, " & _
                                        "CD_FILIAL, " & _
                                        "DS_CODI_REV, " & _
                                        "DS_CODI_FAB, " & _
                                        "DS_CODI_PRO, " & _
                                        "DS_DESC_PRO, " & _
                                        "DS_UNID_PRO, " & _
                                        "DS_BARR_PRO, " & _
                                        "DT_DATE_PRO, " & _
                                        "DS_LOTE_PRO, " & _
                                        "NR_QTDI_PRO, " & _
                                        "NR_QTTR_PRO, " & _
                                        "NR_QTBL_PRO, " & _
                                        "VL_CMED_PRO, " & _
                                        "VL_CUEN_PRO, " & _
                                        "NR_QTDE_PRO) " & _
                                        " VALUES (" & _
                                                "'" & Replace(codi_pro, "'", "''") & "', " & _
                                                     "'" & Replace(codi_rev, "'", "''") & "', " & _
                                                          "'" & Replace(codi_rev, "'", "''") & "', " & _
                                                          "'" & Replace(codi_fab, "'", "''") & "', " & _
                                                          "'" & Replace(codi_pro, "'", "''") & "', " & _
                                                          "'" & Replace(desc_pro, "'", "''") & "', " & _
                                                          "'" & Replace(unid_pro, "'", "''") & "', " & _
                                                          "'" & Replace(barr_pro, "'", "''") & "', " & _
                                                          "CONVERT(DATETIME, '" & Format(DtIni, "yyyy-MM-dd") & "', 120), " & _
                                                          "'" & Replace(lote_pro, "'", "''") & "', " & _
                                            "" & Replace(qtdi_pro, ",", ".") & ", " & _
                                            "" & Replace(qttr_pro, ",", ".") & ", " & _
                                            "" & Replace(qtbl_pro, ",", ".") & ", " & _
                                            "" & Replace(cmed_pro, ",", ".") & ", " & _
                                            "" & Replace(cuen_pro, ",", ".") & ", " & _
                                            "" & Replace(qtde_pro, ",", ".") & ")")

                            DtIni = DtIni.AddDays(1)
                        Loop
                    End If
                End If

                ' Setting the reference to Nothing after closing means the Finally block skips the
                ' second close on success.
                .Close()
                rsBasf = Nothing
            End With
        Catch ex As Exception
            ' The message carries the exception text plus the method name as the event, with the
            ' form name as the source.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        Finally
            ' Closes the recordset only if an error left it open; State 1 is adStateOpen.
            If rsBasf IsNot Nothing AndAlso rsBasf.State = 1 Then rsBasf.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs one command on the module's connection, as the BASF stock rows are written.
    ''' </summary>
    Private Sub ConexaoBancoExecutar(ByVal Comando As String)
        ' Each INSERT is sent as its own Execute call, once per copied row or filled day.
        CnBanco.Execute(Comando)
    End Sub

End Class
