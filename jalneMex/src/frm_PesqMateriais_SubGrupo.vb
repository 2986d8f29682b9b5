' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqMateriais_SubGrupo
    Inherits frm_PesqBase

    ''' <summary>
    ''' Visao, Tabela, Coluna_Codigo and Coluna_Descricao give the base search form the view, the
    ''' table and the two key columns. Comando_Pesquisa writes the view name again as a literal, so
    ''' renaming the view means changing both places.
    ''' </summary>
    Protected Overrides ReadOnly Property Visao As String
        Get
            Return "SEL_MATERIAIS_SUBGRUPO"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_MATERIAIS_SUBGRUPO"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            Return "CD_SUBGRUPO"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Descricao As String
        Get
            Return "DS_SUBGRUPO"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        ' The code clause is always present, so rows whose code is zero or less are never listed,
        ' and every clause added below is joined to it with AND.
        Filtro = "(CD_SUBGRUPO > 0)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Val reads the leading number of the text, and Str pads it with a sign space
                    ' that Trim then removes. So "12ab" gives "(CD_SUBGRUPO =12)", while text that
                    ' has no leading digit gives 0, which the first clause already excludes.
                    Filtro = Filtro + " AND (CD_SUBGRUPO =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                Case 1
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' Index 0 of cmb_Metodo matches names that start with the text; any other
                        ' index matches names that contain it. Each single quote is doubled, so
                        ' D'AGUA is written as 'D''AGUA%' and stays inside the literal.
                        Filtro = Filtro + " AND (DS_SUBGRUPO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_SUBGRUPO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 2
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' Field 2 matches on the name of the group that the subgroup belongs to,
                        ' which the view carries in DS_GRUPO next to the subgroup's own columns.
                        Filtro = Filtro + " AND (DS_GRUPO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_GRUPO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select
        End If

        ' Monta_Filtro_Like is called only in contains mode, and Filtro_Binding_Source_Pesquisa is
        ' always called afterwards, so both receive every clause built above.
        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        Comando = "SELECT * FROM DBO.SEL_MATERIAIS_SUBGRUPO WHERE (" + Filtro + ") ORDER BY CD_SUBGRUPO"

        Return Comando
    End Function

    Protected Overrides Sub Retornar_Chamador()
        ' frm_Chamou is the caller key. The code and name go to the form named in each call, and
        ' that form's name differs from the key for some callers.
        Select Case frm_Chamou
            Case "frm_Exportar_Outros_SubGrupos"
                ' This caller takes several subgroups at once (Centra_Pesquisa allows it the
                ' multiple selection), joined by ";" as frm_PesqMateriais_Grupo does for groups.
                If dgv_Pesquisa.SelectedRows.Count > 1 Then
                    Call Retornar_Varios("frm_Exportar_Outros", "txt_SubGrupo", "lbl_SubGrupo")
                ElseIf dgv_Pesquisa.SelectedRows.Count = 1 Then
                    Call Retornar("frm_Exportar_Outros", "txt_SubGrupo", "lbl_SubGrupo")
                End If
            Case "frm_Importar_Arquivo_Entrada_MD_SubGrupo_MD"
                Call Retornar("frm_Importar_Arquivo_Entrada_MD", "txt_SubGrupo", "lbl_SubGrupo")
            Case "frm_Importar_Arquivo_MFD_PDV_Cotepe_SubGrupo"
                Call Retornar("frm_Importar_Arquivo_MFD_PDV_Cotepe", "txt_SubGrupo", "lbl_SubGrupo")
            Case "frm_Exportar_FCI"
                Call Retornar("frm_Exportar_FCI", "txt_SubGrupo", "lbl_SubGrupo")
            Case "frm_Importar_Dados_Importar"
                Call Retornar("frm_Importar_Dados", "txt_SubGrupo", "lbl_SubGrupo")
            Case "frm_Importar_SPED_Importar"
                Call Retornar("frm_Importar_SPED", "txt_SubGrupo", "lbl_SubGrupo")
            Case "frm_Importar_NFCeSAT_SubGrupo"
                Call Retornar("frm_Importar_NFCeSAT", "txt_SubGrupo", "lbl_SubGrupo")
        End Select
    End Sub

    ''' <summary>
    ''' These status texts follow the same field indices as Comando_Pesquisa: 0 is the code, 1 the
    ''' subgroup name and 2 the group name.
    ''' </summary>
    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Código do SubGrupo."
            Case 1
                st_Pesquisa.Text = "Nome do SubGrupo."
            Case 2
                st_Pesquisa.Text = "Nome do Grupo."
        End Select
    End Sub

    ''' <summary>
    ''' This is called only when more than one row is selected, so Codigos is never empty when its
    ''' trailing separator is cut. Codes are joined in grid order, not in the order the user picked
    ''' them: selected rows with codes 7 and then 3 give "7;3;" and then "7;3".
    ''' </summary>
    Private Sub Retornar_Varios(Formulario As String, Campo_Codigo As String, Campo_Descricao As String)
        Dim Tela As Form = Application.OpenForms(Formulario)
        If Tela Is Nothing Then Exit Sub

        Dim Codigos As String = ""
        For i As Integer = 0 To dgv_Pesquisa.RowCount - 1
            If dgv_Pesquisa.Rows(i).Selected Then
                Codigos = Codigos & dgv_Pesquisa.Rows(i).Cells("CD_SUBGRUPO").Value & ";"
            End If
        Next
        For Each Campo As Control In Tela.Controls.Find(Campo_Codigo, True)
            Campo.Text = Mid(Codigos, 1, Len(Codigos) - 1)
            Call Provider_Erro(ErrorProvider, Campo, "")
        Next
        For Each Campo As Control In Tela.Controls.Find(Campo_Descricao, True)
            ' One label cannot show several names, so it receives a fixed marker instead.
            Campo.Text = "SELEÇÃO MULTIPLA"
        Next
        ' SendKeys queues a Tab keystroke, which goes to whichever window is active when the
        ' keystroke is processed.
        SendKeys.Send("{TAB}")
    End Sub

End Class
