''' <summary>
''' Search of the financial portfolios (carteiras).
''' Written from its callers (frm_Financeiro_Baixa_Titulos, frm_Financeiro_Cheques_Recebidos, frm_PesqFinanceiro_Baixa_Titulos): it lists TBL_FINANCEIRO_CARTEIRA by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_PesqCarteira
    Inherits frm_PesqBase

    Public Sub New()
        Me.Name = "frm_PesqCarteira"
        Me.Text = "Pesquisa de Carteiras"
    End Sub

    Protected Overrides Sub Pesquisar()
        Try
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' Only active portfolios are listed. Unlike the CME search, there is no company
            ' filter.
            Dim _Sql As String = "(X_ATIVO = 1)"

            If Trim(txt_Texto.Text) <> "" Then
                If IsNumeric(txt_Texto.Text) Then
                    ' Numeric text is an exact code match, for example "3" gives (CD_CARTEIRA =
                    ' 3). Other text is a contains-search with single quotes doubled.
                    _Sql = _Sql & " AND (CD_CARTEIRA = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    _Sql = _Sql & " AND (DS_CARTEIRA LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            ' The rows come from TBL_FINANCEIRO_CARTEIRA, sorted by description, under the same
            ' DataSet table name.
            Listar("SELECT CD_CARTEIRA, DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE " & _Sql & " ORDER BY DS_CARTEIRA", "TBL_FINANCEIRO_CARTEIRA")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Protected Overrides Sub Selecionar()
        Try
            ' Without a current row nothing is copied and the window does not close.
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            ' The caller may itself be a search window, frm_PesqFinanceiro_Baixa_Titulos. Every
            ' branch fills that caller's txt_Carteira and lbl_Carteira and then sends TAB.
            Select Case frm_Chamou
                Case "frm_Financeiro_Baixa_Titulos"
                    frm_Financeiro_Baixa_Titulos.txt_Carteira.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CARTEIRA").Value & ""
                    frm_Financeiro_Baixa_Titulos.lbl_Carteira.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CARTEIRA").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Carteira, "")
                    SendKeys.Send("{TAB}")
                Case "frm_PesqFinanceiro_Baixa_Titulos"
                    frm_PesqFinanceiro_Baixa_Titulos.txt_Carteira.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CARTEIRA").Value & ""
                    frm_PesqFinanceiro_Baixa_Titulos.lbl_Carteira.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CARTEIRA").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_PesqFinanceiro_Baixa_Titulos.txt_Carteira, "")
                    SendKeys.Send("{TAB}")
                ' A DBNull cell becomes an empty string through the & "" concatenation.
                Case "frm_Financeiro_Cheques_Recebidos"
                    frm_Financeiro_Cheques_Recebidos.txt_Carteira.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CARTEIRA").Value & ""
                    frm_Financeiro_Cheques_Recebidos.lbl_Carteira.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CARTEIRA").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Cheques_Recebidos.txt_Carteira, "")
                    SendKeys.Send("{TAB}")
            End Select

            ' An unlisted caller reaches this Close without any field being filled.
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
