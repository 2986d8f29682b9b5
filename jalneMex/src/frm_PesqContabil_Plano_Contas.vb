' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqContabil_Plano_Contas
    Inherits frm_PesqBase

    Protected Overrides ReadOnly Property Visao As String
        Get
            Return "SEL_CONTABIL_PLANO_CONTAS"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_CONTABIL_PLANO_CONTAS"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            Return "CD_CONTA"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Descricao As String
        Get
            Return "DS_CONTA"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        ' The code condition comes first, so the field conditions, and the company and active
        ' conditions after them, can all be joined with AND.
        Filtro = "(CD_CONTA > 0)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Val keeps the leading number and Trim drops the space Str puts before it:
                    ' "301-x" gives "(CD_CONTA =301)".
                    Filtro = Filtro + " AND (CD_CONTA =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                Case 1
                    If cmb_Metodo.SelectedIndex = 0 Then
                        Filtro = Filtro + " AND (DS_CONTA Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_CONTA Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 2
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' Index 2 searches the classification text, which is also the column the
                        ' rows are sorted by.
                        Filtro = Filtro + " AND (DS_CLASSIFICACAO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_CLASSIFICACAO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select
        End If

        ' Only the accounts of the company in use that are open to postings.
        Filtro = Filtro + " AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (X_ATIVO = 1)"

        ' This runs after the company and active conditions are appended, so Monta_Filtro_Like
        ' receives the full filter, not just the field condition.
        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        ' Rows are sorted by classification rather than by the code column.
        Comando = "SELECT * FROM DBO.SEL_CONTABIL_PLANO_CONTAS WHERE (" + Filtro + ") ORDER BY DS_CLASSIFICACAO"

        Return Comando
    End Function

    Protected Overrides Sub Retornar_Chamador()
        ' Retornar looks the form up in Application.OpenForms by its first argument. If that form
        ' is not open, it returns without filling anything.
        Select Case frm_Chamou
            Case "frm_Importar_SITEF_Conta_Contabil"
                Call Retornar("frm_Importar_SITEF", "txt_Conta_Contabil", "lbl_Conta_Contabil")
            Case "frm_Exportar_Outros_Debito"
                Call Retornar("frm_Exportar_Outros", "txt_Conta_Escrit_Resumida", "lbl_Conta_Escrit_Resumida")
            Case "frm_Exportar_Outros_Resumida"
                Call Retornar("frm_Exportar_Outros", "txt_Conta_Escrit_Resumida", "lbl_Conta_Escrit_Resumida")
        End Select
    End Sub

    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Código da Conta."
            Case 1
                st_Pesquisa.Text = "Descrição da Conta."
            Case 2
                st_Pesquisa.Text = "Classificação da Conta."
        End Select
    End Sub

End Class
