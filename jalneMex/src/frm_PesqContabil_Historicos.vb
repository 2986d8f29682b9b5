' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqContabil_Historicos
    Inherits frm_PesqBase

    Protected Overrides ReadOnly Property Visao As String
        Get
            Return "SEL_CONTABIL_HISTORICOS"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_CONTABIL_HISTORICOS"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            Return "CD_HISTORICO"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Descricao As String
        Get
            Return "DS_HISTORICO"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        ' The code condition is always present, so the field conditions and the helpers below
        ' always receive a non-empty filter to extend.
        Filtro = "(CD_HISTORICO > 0)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' For example, "0045" gives Val 45 and "(CD_HISTORICO =45)". The leading space
                    ' that Str adds before a positive number is removed by Trim.
                    Filtro = Filtro + " AND (CD_HISTORICO =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                Case 1
                    If cmb_Metodo.SelectedIndex = 0 Then
                        Filtro = Filtro + " AND (DS_HISTORICO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_HISTORICO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select
        End If

        ' This runs whenever method index 1 is chosen, even when the text is empty or the code
        ' field is chosen. The result of Monta_Filtro_Like replaces the whole filter.
        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        Comando = "SELECT * FROM DBO.SEL_CONTABIL_HISTORICOS WHERE (" + Filtro + ") ORDER BY CD_HISTORICO"

        Return Comando
    End Function

    Protected Overrides Sub Retornar_Chamador()
        Select Case frm_Chamou
            ' The key differs from the form name. Retornar is given "frm_Importar_SITEF" and fills
            ' its history code box and label, searching the whole control tree of that form.
            Case "frm_Importar_SITEF_Historico_Contabil"
                Call Retornar("frm_Importar_SITEF", "txt_Historico_Contabil", "lbl_Historico_Contabil")
        End Select
    End Sub

    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Código do Histórico."
            Case 1
                st_Pesquisa.Text = "Descrição do Histórico."
        End Select
    End Sub

End Class
