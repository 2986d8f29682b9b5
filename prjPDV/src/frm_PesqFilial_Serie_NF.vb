''' <summary>
''' Search of the invoice series of the current company and branch.
''' Written from its callers (frm_Notas_Faturamento, frm_Outras_Notas): it lists SEL_EMPRESAS_FILIAIS_SERIE_NOTAS by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_PesqFilial_Serie_NF
    Inherits frm_PesqBase

    Public Sub New()
        Me.Name = "frm_PesqFilial_Serie_NF"
        Me.Text = "Pesquisa de Séries de Notas"
    End Sub

    Protected Overrides Sub Pesquisar()
        Try
            ' With no caller recorded, the name in frm_Nome is used, so Selecionar still has a
            ' form to send the row to.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Dim _Sql As String = "(X_ATIVO = 1)"
            ' Only active series of the current company and branch are listed, whatever is typed.
            _Sql = _Sql & " AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"

            If Trim(txt_Texto.Text) <> "" Then
                ' Numeric text matches the code exactly, so "12" gives CD_SERIE = 12. Any other
                ' text matches part of the description, with quotes doubled, so "A'B" gives LIKE
                ' '%A''B%'.
                If IsNumeric(txt_Texto.Text) Then
                    _Sql = _Sql & " AND (CD_SERIE = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    _Sql = _Sql & " AND (DS_SERIE LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            Listar("SELECT CD_SERIE, DS_SERIE, DS_ESPECIE_NF FROM DBO.SEL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE " & _Sql & " ORDER BY DS_SERIE", "SEL_EMPRESAS_FILIAIS_SERIE_NOTAS")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Protected Overrides Sub Selecionar()
        Try
            ' With no row selected, nothing is sent back and this form stays open.
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            ' A caller name outside these cases gets no values, but the form still closes below.
            Select Case frm_Chamou
                Case "frm_Notas_Faturamento"
                    frm_Notas_Faturamento.txt_SerieNF.Text = dgv_Pesquisa.CurrentRow.Cells("CD_SERIE").Value & ""
                    frm_Notas_Faturamento.lbl_SerieNF.Text = dgv_Pesquisa.CurrentRow.Cells("DS_SERIE").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_SerieNF, "")
                    ' The queued TAB moves focus on from the series box once control returns to
                    ' the caller.
                    SendKeys.Send("{TAB}")
                Case "frm_Outras_Notas"
                    frm_Outras_Notas.txt_SerieNF.Text = dgv_Pesquisa.CurrentRow.Cells("CD_SERIE").Value & ""
                    frm_Outras_Notas.lbl_SerieNF.Text = dgv_Pesquisa.CurrentRow.Cells("DS_SERIE").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_SerieNF, "")
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
