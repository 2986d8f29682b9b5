''' <summary>
''' Search of the cost centres.
''' Written from its callers (frm_Custos_Desdobramentos): it lists SEL_CUSTOS_CENTRO_CUSTOS by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_PesqCentro_Custos
    Inherits frm_PesqBase

    Public Sub New()
        Me.Name = "frm_PesqCentro_Custos"
        Me.Text = "Pesquisa de Centros de Custos"
    End Sub

    Protected Overrides Sub Pesquisar()
        Try
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' "(1 = 1)" lets the text clause begin with AND. With empty text, every cost centre in
            ' the view is listed.
            Dim _Sql As String = "(1 = 1)"

            If Trim(txt_Texto.Text) <> "" Then
                If IsNumeric(txt_Texto.Text) Then
                    ' Numeric text matches the code exactly, for example "15" gives
                    ' (CD_CENTRO_CUSTO = 15). Any other text is matched anywhere in the
                    ' description.
                    _Sql = _Sql & " AND (CD_CENTRO_CUSTO = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    _Sql = _Sql & " AND (DS_CENTRO_CUSTO LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            ' The query reads the SEL_CUSTOS_CENTRO_CUSTOS view, ordered by description, and the
            ' DataSet table carries the same name.
            Listar("SELECT CD_CENTRO_CUSTO, DS_CENTRO_CUSTO FROM DBO.SEL_CUSTOS_CENTRO_CUSTOS WHERE " & _Sql & " ORDER BY DS_CENTRO_CUSTO", "SEL_CUSTOS_CENTRO_CUSTOS")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Protected Overrides Sub Selecionar()
        Try
            ' An empty grid leaves no current row, so the window stays open.
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            Select Case frm_Chamou
                ' This is the only caller handled. Any other frm_Chamou value just closes the
                ' window without copying the row.
                Case "frm_Custos_Desdobramentos"
                    frm_Custos_Desdobramentos.txt_Centro_Custo.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CENTRO_CUSTO").Value & ""
                    frm_Custos_Desdobramentos.lbl_Centro_Custo.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CENTRO_CUSTO").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Custos_Desdobramentos.txt_Centro_Custo, "")
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
