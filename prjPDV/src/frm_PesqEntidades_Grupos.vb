''' <summary>
''' Search of the entity groups.
''' Written from its callers (frm_Financeiro_Baixa_Titulos, frm_PesqFinanceiro_Baixa_Titulos): it lists TBL_ENTIDADES_GRUPO by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_PesqEntidades_Grupos
    Inherits frm_PesqBase

    Public Sub New()
        Me.Name = "frm_PesqEntidades_Grupos"
        Me.Text = "Pesquisa de Grupos de Entidades"
    End Sub

    Protected Overrides Sub Pesquisar()
        Try
            ' With no caller recorded, frm_Chamou falls back to frm_Nome, so Selecionar copies the
            ' row back only if that value names one of its two handled forms.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' "(1 = 1)" is always true, so each filter can be appended as " AND ..."; with an
            ' empty search box every group is listed.
            Dim _Sql As String = "(1 = 1)"

            If Trim(txt_Texto.Text) <> "" Then
                If IsNumeric(txt_Texto.Text) Then
                    ' Numeric text matches the exact code, e.g. "12" adds AND (CD_GRUPO = 12).
                    _Sql = _Sql & " AND (CD_GRUPO = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    ' Other text matches anywhere in the description; quotes are doubled, so
                    ' D'Ouro becomes 'D''Ouro' inside the literal.
                    _Sql = _Sql & " AND (DS_GRUPO LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            Listar("SELECT CD_GRUPO, DS_GRUPO FROM DBO.TBL_ENTIDADES_GRUPO WHERE " & _Sql & " ORDER BY DS_GRUPO", "TBL_ENTIDADES_GRUPO")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Protected Overrides Sub Selecionar()
        Try
            ' Without a selected row nothing is returned and the form stays open.
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            Select Case frm_Chamou
                Case "frm_Financeiro_Baixa_Titulos"
                    frm_Financeiro_Baixa_Titulos.txt_Grupo.Text = dgv_Pesquisa.CurrentRow.Cells("CD_GRUPO").Value & ""
                    frm_Financeiro_Baixa_Titulos.lbl_Grupo.Text = dgv_Pesquisa.CurrentRow.Cells("DS_GRUPO").Value & ""
                    ' Clears any error mark on the code box, then a TAB keystroke is queued to
                    ' move focus onward.
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Grupo, "")
                    SendKeys.Send("{TAB}")
                Case "frm_PesqFinanceiro_Baixa_Titulos"
                    frm_PesqFinanceiro_Baixa_Titulos.txt_Grupo.Text = dgv_Pesquisa.CurrentRow.Cells("CD_GRUPO").Value & ""
                    frm_PesqFinanceiro_Baixa_Titulos.lbl_Grupo.Text = dgv_Pesquisa.CurrentRow.Cells("DS_GRUPO").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_PesqFinanceiro_Baixa_Titulos.txt_Grupo, "")
                    SendKeys.Send("{TAB}")
            End Select

            ' Closes for every caller, even one no Case matched.
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
