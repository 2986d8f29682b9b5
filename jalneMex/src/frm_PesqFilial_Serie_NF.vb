' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqFilial_Serie_NF
    Inherits frm_PesqBase

    Protected Overrides ReadOnly Property Visao As String
        Get
            ' The base names the loaded table and the DataMember with this, so it has to equal the
            ' view in the FROM clause of Comando_Pesquisa.
            Return "SEL_EMPRESAS_FILIAIS_SERIE_NOTAS"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            ' Retornar copies this cell of the current row into the caller's series box, and the
            ' base centres its header on load.
            Return "CD_SERIE"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Descricao As String
        Get
            Return "DS_SERIE"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        ' The code condition is always written, so each later piece, including the company and
        ' branch conditions, is joined with AND.
        Filtro = "(CD_SERIE > 0)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' The text becomes a plain number: "3A" gives Val 3 and "(CD_SERIE =3)".
                    ' Non-numeric text gives 0, which "> 0" excludes.
                    Filtro = Filtro + " AND (CD_SERIE =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                Case 1
                    If cmb_Metodo.SelectedIndex = 0 Then
                        Filtro = Filtro + " AND (DS_SERIE Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_SERIE Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 2
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' Index 2 filters by the note species text, using starts-with or contains
                        ' as chosen in cmb_Metodo.
                        Filtro = Filtro + " AND (DS_ESPECIE_NF Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_ESPECIE_NF Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select
        End If

        ' The series belong to a branch: only those of the company and branch in use are listed.
        Filtro = Filtro + " AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"

        ' This runs after the company and branch conditions are appended, so Monta_Filtro_Like
        ' receives the complete filter.
        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        ' Rows are ordered by series code.
        Comando = "SELECT * FROM DBO.SEL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (" + Filtro + ") ORDER BY CD_SERIE"

        Return Comando
    End Function

    Protected Overrides Sub Retornar_Chamador()
        ' Most keys name a form whose fields are txt_SerieNF and lbl_SerieNF.
        ' frmImportarRetornoRpsNFSe uses txtSerie and lblSerie instead, and Controls.Find must
        ' find those exact names or nothing is filled.
        Select Case frm_Chamou
            Case "frm_Exportar_RPS_Serie"
                Call Retornar("frm_Exportar_RPS", "txt_SerieNF", "lbl_SerieNF")
            Case "frm_Exportar_Modelo_Serie"
                Call Retornar("frm_Exportar_Modelo", "txt_SerieNF", "lbl_SerieNF")
            Case "frm_Exportar_Nota_Paulista"
                Call Retornar("frm_Exportar_Nota_Paulista", "txt_SerieNF", "lbl_SerieNF")
            Case "frm_Exportar_Contabilidade_Serie"
                Call Retornar("frm_Exportar_Contabilidade", "txt_SerieNF", "lbl_SerieNF")
            Case "frm_Integracao_Mivorio_Tributario"
                Call Retornar("frm_Integracao_Mivorio_Tributario", "txt_SerieNF", "lbl_SerieNF")
            Case "frmImportarRetornoRpsNFSe"
                Call Retornar("frmImportarRetornoRpsNFSe", "txtSerie", "lblSerie")
        End Select
    End Sub

    ''' <summary>
    ''' The hint indices must stay in step with the cases in Comando_Pesquisa and the items of
    ''' cmb_Campos. Index 0 is also the digits-only field in the base's key filter.
    ''' </summary>
    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Código da Série."
            Case 1
                st_Pesquisa.Text = "Série da Nota."
            Case 2
                st_Pesquisa.Text = "Espécie da Nota."
        End Select
    End Sub

End Class
