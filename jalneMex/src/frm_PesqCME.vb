' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqCME
    Inherits frm_PesqBase

    ''' <summary>
    ''' The base form uses this as the name of the loaded DataSet table and as the binding source's
    ''' DataMember, so it must match the view named in the FROM of Comando_Pesquisa.
    ''' </summary>
    Protected Overrides ReadOnly Property Visao As String
        Get
            Return "SEL_CME"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_CME"
        End Get
    End Property

    ''' <summary>
    ''' The base centres this column's header, and Retornar reads the current row's cell by this
    ''' name, so the view must return a column with this name.
    ''' </summary>
    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            Return "CD_CME"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Descricao As String
        Get
            Return "DS_CME"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        ' This condition is always written first, so every later piece can be appended with a
        ' leading AND.
        Filtro = "(CD_CME > 0)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Val keeps only the leading number, and Str puts a space before a positive
                    ' one, which Trim removes. So "12a" becomes "(CD_CME =12)", while "abc" gives
                    ' "=0", which the "> 0" above leaves with no rows.
                    Filtro = Filtro + " AND (CD_CME =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                Case 1
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' Quotes are doubled so the typed text cannot close the literal early:
                        ' D'Ouro gives Like 'D''Ouro%', a starts-with match. The Else branch puts
                        ' % on both sides for a contains match.
                        Filtro = Filtro + " AND (DS_CME Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_CME Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select
        End If

        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        Comando = "SELECT * FROM DBO.SEL_CME WHERE (" + Filtro + ") ORDER BY CD_CME"

        Return Comando
    End Function

    Protected Overrides Sub Retornar_Chamador()
        ' frm_Chamou holds a key, not always a form name. Keys that name the same form pick
        ' different field pairs, such as txt_Natureza or txt_Natureza_ST. A key with no case here
        ' hands nothing back, yet Selecionar still closes the search.
        Select Case frm_Chamou
            Case "frm_Importar_Arquivo_Entrada_MD_Importar_Entrada_MD"
                Call Retornar("frm_Importar_Arquivo_Entrada_MD", "txt_Natureza", "lbl_Natureza")
            Case "frm_Importar_Arquivo_MFD_PDV_Cotepe_Importar_MFD"
                Call Retornar("frm_Importar_Arquivo_MFD_PDV_Cotepe", "txt_Natureza", "lbl_Natureza")
            Case "frm_Importar_Arquivo_MFD_PDV_Cotepe_ST_Importar_MFD"
                Call Retornar("frm_Importar_Arquivo_MFD_PDV_Cotepe", "txt_Natureza_ST", "lbl_Natureza_ST")
            Case "frm_Importar_Dados_Importar_Natureza_Saida"
                Call Retornar("frm_Importar_Dados", "txt_Natureza_Saida", "lbl_Natureza_Saida")
            Case "frm_Importar_Dados_Importar_Natureza_Servicos"
                Call Retornar("frm_Importar_Dados", "txt_Natureza_Servicos", "lbl_Natureza_Servicos")
            Case "frm_Importar_SPED_Importar_Natureza_Entrada"
                Call Retornar("frm_Importar_SPED", "txt_Natureza", "lbl_Natureza")
            Case "frm_Importar_SPED_Importar_Natureza_Saida"
                Call Retornar("frm_Importar_SPED", "txt_Natureza_Saida", "lbl_Natureza_Saida")
            Case "frm_Importar_NFCeSAT_Importar_CME"
                Call Retornar("frm_Importar_NFCeSAT", "txt_Natureza", "lbl_Natureza")
            Case "frm_Importar_NFCeSAT_ST_Importar_CME"
                Call Retornar("frm_Importar_NFCeSAT", "txt_Natureza_ST", "lbl_Natureza_ST")
        End Select
    End Sub

    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Código da Natureza de Operação."
            Case 1
                st_Pesquisa.Text = "Descrição da Natureza de Operação."
        End Select
    End Sub

End Class
