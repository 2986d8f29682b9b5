' Looks up a material's latest kardex balance on or before the form's final date, filtered by the
' company and branch text boxes, and returns it as text, or "0" when no entry matches.
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine

Imports jalneMex.Procedures
Imports jalneMex.Variaveis

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "[Funçoes Tela]"

    Private Function Busca_Estoque_Posicao(ByVal Cd_Material As Integer) As String
        Dim Rst As New ADODB.Recordset
        Try

            Dim Ssql As String = String.Empty
            Dim Saldo As String
            Saldo = "0"

            Rst.ActiveConnection = Variaveis.CnBanco
            ' A client-side cursor lets RecordCount report the real row count below instead of -1.
            Rst.CursorLocation = CursorLocationEnum.adUseClient
            With Rst
                ' TOP 1 with descending CD_CONTADOR picks the most recent entry, and the date is
                ' written as yyyy-MM-dd so the query text does not depend on the machine's locale.
                Ssql = "SELECT TOP 1 NR_SALDO  " & _
                        "FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE " & _
                        "WHERE (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ") " & _
                        "AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ") " & _
                        "AND (CD_MATERIAL = " & Cd_Material & ") " & _
                        "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " & _
                        "AND (CD_CONTADOR > 0) " & _
                        "ORDER BY CD_CONTADOR DESC"
                .Open(Source:=Ssql, _
                      CursorType:=CursorTypeEnum.adOpenDynamic, _
                      LockType:=LockTypeEnum.adLockReadOnly, _
                      Options:=-1)
                Ssql = String.Empty

                If .RecordCount > 0 Then
                    Saldo = Replace(CStr(CDbl(!NR_SALDO)), ".", "")
                End If
            End With
            Rst.Close()
            Rst = Nothing
            Busca_Estoque_Posicao = Saldo
        Catch Erro As Exception
            ' Non-numeric or invalid text in the filter boxes also lands here, and the function
            ' then returns Nothing rather than "0".
            If Rst.State = 1 Then Rst.Close()
            Trata_Erros(Erro.Message & vbCrLf & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Function

#End Region
End Class
