' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqPDV_Impressoras
    Inherits frm_PesqBase

    ''' <summary>
    ''' The view, the table and the code and description columns are handed to the base search form.
    ''' The query below repeats the view name as a literal.
    ''' </summary>
    Protected Overrides ReadOnly Property Visao As String
        Get
            Return "SEL_PDV_IMPRESSORAS"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_PDV_IMPRESSORAS"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            Return "CD_IMPRESSORA"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Descricao As String
        Get
            Return "DS_IMPRESSORA"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        ' The base clause keeps codes of zero or less out of the list, and every later clause is
        ' ANDed onto it.
        Filtro = "(CD_IMPRESSORA > 0)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' A code is matched exactly: "5" becomes "(CD_IMPRESSORA =5)", while "abc"
                    ' becomes 0 and so finds nothing.
                    Filtro = Filtro + " AND (CD_IMPRESSORA =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                Case 1
                    If cmb_Metodo.SelectedIndex = 0 Then
                        Filtro = Filtro + " AND (DS_IMPRESSORA Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_IMPRESSORA Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 2
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' The serial number is matched as text, by prefix or by contains, under
                        ' the same cmb_Metodo rule as the description.
                        Filtro = Filtro + " AND (NR_SERIE Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (NR_SERIE Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select
        End If

        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        Comando = "SELECT * FROM DBO.SEL_PDV_IMPRESSORAS WHERE (" + Filtro + ") ORDER BY CD_IMPRESSORA"

        Return Comando
    End Function

    Protected Overrides Sub Retornar_Chamador()
        ' Two keys return to frm_Importar_NFCeSAT. The exclusion key fills that form's movement
        ' printer fields instead of its main printer fields.
        Select Case frm_Chamou
            Case "frm_Importar_Arquivo_MFD_PDV_Cotepe"
                Call Retornar("frm_Importar_Arquivo_MFD_PDV_Cotepe", "txt_Impressora", "lbl_Impressora")
            Case "frm_Importar_NFCeSAT"
                Call Retornar("frm_Importar_NFCeSAT", "txt_Impressora", "lbl_Impressora")
            Case "frm_Importar_NFCeSAT_Exclusao_Dados"
                Call Retornar("frm_Importar_NFCeSAT", "txt_Impressora_Movimento", "lbl_Impressora_Movimento")
        End Select
    End Sub

    ''' <summary>
    ''' These indices match those of Comando_Pesquisa: 0 is the code, 1 the description and 2 the
    ''' serial number.
    ''' </summary>
    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Código da Impressora."
            Case 1
                st_Pesquisa.Text = "Descrição da Impressora."
            Case 2
                st_Pesquisa.Text = "Número de Série da Impressora."
        End Select
    End Sub

End Class
