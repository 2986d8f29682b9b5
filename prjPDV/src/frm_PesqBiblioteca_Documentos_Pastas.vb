''' <summary>
''' Search of the document library folders.
''' Written from its callers (-, frm_Importar_Arquivos): it lists SEL_BIBLIOTECA_DOCUMENTOS_PASTAS by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_PesqBiblioteca_Documentos_Pastas
    Inherits frm_PesqBase

    Public Sub New()
        Me.Name = "frm_PesqBiblioteca_Documentos_Pastas"
        Me.Text = "Pesquisa de Pastas"
    End Sub

    Protected Overrides Sub Pesquisar()
        Try
            ' The base Shown handler makes the same fallback. Repeating it here also covers
            ' searches started by Enter or the button.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' "(1 = 1)" is always true, so the text clause can be appended with AND. With empty
            ' text, every folder is listed.
            Dim _Sql As String = "(1 = 1)"

            If Trim(txt_Texto.Text) <> "" Then
                ' Numeric text searches by exact code, for example "42" gives (CD_PASTA = 42). Any
                ' other text does a contains-search on the description.
                If IsNumeric(txt_Texto.Text) Then
                    _Sql = _Sql & " AND (CD_PASTA = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    ' Single quotes are doubled so the text stays one SQL literal, for example
                    ' D'AGUA becomes '%D''AGUA%'.
                    _Sql = _Sql & " AND (DS_PASTA LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            Listar("SELECT CD_PASTA, DS_PASTA FROM DBO.SEL_BIBLIOTECA_DOCUMENTOS_PASTAS WHERE " & _Sql & " ORDER BY DS_PASTA", "SEL_BIBLIOTECA_DOCUMENTOS_PASTAS")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Protected Overrides Sub Selecionar()
        Try
            ' With an empty grid there is no current row, so nothing is returned and the window
            ' stays open.
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            ' A caller name not listed here selects nothing and only closes the window.
            Select Case frm_Chamou
                Case "frm_Importar_Arquivos"
                    ' Concatenating with "" turns a DBNull cell into an empty string before it is
                    ' assigned to Text.
                    frm_Importar_Arquivos.txt_Pasta.Text = dgv_Pesquisa.CurrentRow.Cells("CD_PASTA").Value & ""
                    frm_Importar_Arquivos.lbl_Pasta.Text = dgv_Pesquisa.CurrentRow.Cells("DS_PASTA").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Importar_Arquivos.txt_Pasta, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Biblioteca_Documentos_Pastas"
                    ' For this caller, the code goes into the shared Codigo_Pesquisado instead of
                    ' a text box, and no TAB is sent.
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_PASTA").Value
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
