' Returns the status code of the invoicing record whose key is shown in lbl_Cod by querying
' TBL_NOTAS_FATURAMENTO through CnBanco and Abrir_RecordSet. When the label is not numeric, or an
' error is passed to Trata_Erros, the function ends without Return and yields the Byte default of
' 0.
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Private Function Documento_Status() As Byte

        Try

            ' The label text is concatenated straight into the SQL, so only numeric text is
            ' queried.
            If IsNumeric(lbl_Cod.Text) = True Then

                Dim Rst As New ADODB.Recordset
                Dim Sql As String = ""
                Dim CdStatus As Byte

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Sql = "SELECT" & _
                          " CD_STATUS" & _
                          " FROM" & _
                          " DBO.TBL_NOTAS_FATURAMENTO" & _
                          " WHERE" & _
                          " (CD_LANCAMENTO = " & lbl_Cod.Text & ")"

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, Sql)

                    Sql = String.Empty

                    ' The Finally closes the recordset even when reading the field fails, before
                    ' the outer Catch handles the error.
                    Try
                        CdStatus = .Fields("CD_STATUS").Value
                    Finally
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                    End Try

                End With

                Rst = Nothing

                Return CdStatus
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Function

End Class
