' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqLog_Alteracoes
    Inherits frm_PesqBase

    Protected Overrides ReadOnly Property Visao As String
        Get
            Return "TBL_LOG"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_LOG"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            Return "DT_LOG"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        Filtro = "(DT_LOG IS NOT NULL)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    If cmb_Metodo.SelectedIndex = 0 Then
                        Filtro = Filtro + " AND (DS_LOGIN Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_LOGIN Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 1
                    If cmb_Metodo.SelectedIndex = 0 Then
                        Filtro = Filtro + " AND (DS_CAMPO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_CAMPO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select
        End If

        ' The history listed is the one TBL_LOG keeps for the screen that opened the search
        ' (DS_NOMEFORM is the screen's Name, which the caller leaves in frm_Nome).
        Filtro = Filtro + " AND (DS_NOMEFORM = '" + Replace(frm_Chamou, "'", "''") + "')"

        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        Comando = "SELECT * FROM DBO.TBL_LOG WHERE (" + Filtro + ") ORDER BY DT_LOG DESC"

        Return Comando
    End Function

    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Login do Usuário."
            Case 1
                st_Pesquisa.Text = "Campo Alterado."
        End Select
    End Sub

    Protected Overrides Sub Filtra_Tecla(e As KeyPressEventArgs)
        e.KeyChar = Letras(e.KeyChar, False)
    End Sub

    ' Every field here is text, so the starts-with or contains choice always applies.
    Protected Overrides Sub Habilita_Metodo()
    End Sub

End Class
