''' <summary>
''' Search of the stock movement codes (CME) of the current company.
''' Written from its callers (frm_Notas_Faturamento_Itens, frm_Outras_Notas_Itens): it lists TBL_CME by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_PesqCME
    Inherits frm_PesqBase

    Public Sub New()
        Me.Name = "frm_PesqCME"
        Me.Text = "Pesquisa de CME"
    End Sub

    Protected Overrides Sub Pesquisar()
        Try
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' Only active CMEs of the current company are listed. Codigo_Empresa is concatenated
            ' into the SQL as it stands.
            Dim _Sql As String = "(X_ATIVO = 1)"
            _Sql = _Sql & " AND (CD_EMPRESA = " & Codigo_Empresa & ")"

            If Trim(txt_Texto.Text) <> "" Then
                If IsNumeric(txt_Texto.Text) Then
                    ' Numeric text is an exact code match, for example "7" gives (CD_CME = 7).
                    ' Other text is matched anywhere in DS_CME.
                    _Sql = _Sql & " AND (CD_CME = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    _Sql = _Sql & " AND (DS_CME LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            ' The DataSet table name passed here matches the FROM view, and rows are ordered by
            ' description.
            Listar("SELECT CD_CME, DS_CME FROM DBO.TBL_CME WHERE " & _Sql & " ORDER BY DS_CME", "TBL_CME")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Protected Overrides Sub Selecionar()
        Try
            ' An empty grid has no current row, so the window stays open.
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            Select Case frm_Chamou
                ' Each caller gets the code in its txt_CME and the description in lbl_CME. A name
                ' that is not listed only closes the window.
                Case "frm_Notas_Faturamento_Itens"
                    frm_Notas_Faturamento_Itens.txt_CME.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CME").Value & ""
                    frm_Notas_Faturamento_Itens.lbl_CME.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CME").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_CME, "")
                    SendKeys.Send("{TAB}")
                ' This branch follows the same steps as the first, against the other items form's
                ' own controls.
                Case "frm_Outras_Notas_Itens"
                    frm_Outras_Notas_Itens.txt_CME.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CME").Value & ""
                    frm_Outras_Notas_Itens.lbl_CME.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CME").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas_Itens.txt_CME, "")
                    SendKeys.Send("{TAB}")
            End Select

            ' Closing fires FormClosed, which clears frm_Chamou and frm_Nome for the next search.
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
