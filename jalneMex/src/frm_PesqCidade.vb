' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqCidade
    Inherits frm_PesqBase

    Protected Overrides ReadOnly Property Visao As String
        Get
            ' The base also reads the loaded DataSet table by this name, so it must equal the view
            ' in the FROM clause below.
            Return "SEL_ENDERECO_CIDADES"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_ENDERECO_CIDADES"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            Return "CD_CIDADE"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Descricao As String
        Get
            Return "DS_CIDADE"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        Filtro = "(CD_CIDADE > 0)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Trim(Str(Val(...))) turns the text into a bare number: "7x" gives
                    ' "(CD_CIDADE =7)". Text with no leading digits gives 0, which the "> 0"
                    ' condition rejects.
                    Filtro = Filtro + " AND (CD_CIDADE =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                Case 1
                    If cmb_Metodo.SelectedIndex = 0 Then
                        Filtro = Filtro + " AND (DS_CIDADE Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_CIDADE Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 2
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' Index 2 matches the state abbreviation as text, so a starts-with search
                        ' for "S" lets every abbreviation that begins with S through.
                        Filtro = Filtro + " AND (DS_UF Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_UF Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select
        End If

        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        ' Rows come back ordered by city name rather than by code. The base then passes the
        ' binding source to Ordenar_Dados_Configuracao_Usuario.
        Comando = "SELECT * FROM DBO.SEL_ENDERECO_CIDADES WHERE (" + Filtro + ") ORDER BY DS_CIDADE"

        Return Comando
    End Function

    Protected Overrides Sub Retornar_Chamador()
        Select Case frm_Chamou
            ' Only this one caller key is mapped. For any other frm_Chamou value the chosen row is
            ' not handed back, and Selecionar closes the form anyway.
            Case "frm_Exportar_Arquivo_Livro_ISS_Eletronico"
                Call Retornar("frm_Exportar_Arquivo_Livro_ISS_Eletronico", "txt_Cidade", "lbl_Cidade")
        End Select
    End Sub

    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Código da Cidade."
            Case 1
                st_Pesquisa.Text = "Nome da Cidade."
            Case 2
                st_Pesquisa.Text = "Sigla do Estado."
        End Select
    End Sub

End Class
