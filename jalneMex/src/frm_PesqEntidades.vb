' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqEntidades
    Inherits frm_PesqBase

    ''' <summary>
    ''' This is the table name the base reads back from the DataSet and binds as DataMember, so it
    ''' must equal the view in the FROM clause.
    ''' </summary>
    Protected Overrides ReadOnly Property Visao As String
        Get
            Return "SEL_ENTIDADES"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_ENTIDADES"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            Return "CD_ENTIDADE"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Descricao As String
        Get
            Return "DS_ENTIDADE"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        ' The code condition is always written, so the chosen field's condition can be appended
        ' with AND, and an empty search text still yields a valid filter.
        Filtro = "(CD_ENTIDADE > 0)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Example: "88 Ltda" gives Val 88, Str " 88" and Trim "88", so the filter
                    ' becomes "(CD_ENTIDADE =88)". Letters alone give 0 and no rows.
                    Filtro = Filtro + " AND (CD_ENTIDADE =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                Case 1
                    If cmb_Metodo.SelectedIndex = 0 Then
                        Filtro = Filtro + " AND (DS_ENTIDADE Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_ENTIDADE Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 2
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' Index 2 searches the trade name instead of the legal name. Starts-with
                        ' puts % only after the text, and contains puts it on both sides.
                        Filtro = Filtro + " AND (DS_FANTASIA Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (DS_FANTASIA Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 3
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' CPF/CNPJ is compared as text by Like, so the typed characters must
                        ' appear as they are stored: starts-with "123" matches values beginning
                        ' 123.
                        Filtro = Filtro + " AND (NR_CPFCNPJ Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Filtro = Filtro + " AND (NR_CPFCNPJ Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select
        End If

        ' When method index 1 is chosen, the filter is passed through Monta_Filtro_Like with the
        ' text box. This happens whatever field is selected.
        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        ' Rows are ordered by entity name, not by code.
        Comando = "SELECT * FROM DBO.SEL_ENTIDADES WHERE (" + Filtro + ") ORDER BY DS_ENTIDADE"

        Return Comando
    End Function

    Protected Overrides Sub Retornar_Chamador()
        ' Several keys lead to the same form and fields. For example,
        ' "frm_Importar_NFCeSAT_Entidades" and "frm_Importar_NFCeSA_Entidade" both fill
        ' txt_Entidade on frm_Importar_NFCeSAT. A key that matches no case returns nothing.
        Select Case frm_Chamou
            Case "frm_Exportar_Outros"
                Call Retornar("frm_Exportar_Outros", "txt_Entidade", "lbl_Entidade")
            Case "frm_Exportar_Inventario"
                Call Retornar("frm_Exportar_Inventario", "txt_Entidade", "lbl_Entidade")
            Case "frm_Exportar_Nota_Paulista"
                Call Retornar("frm_Exportar_Nota_Paulista", "txt_Entidade", "lbl_Entidade")
            Case "frm_Integracao_Mivorio_Tributario"
                Call Retornar("frm_Integracao_Mivorio_Tributario", "txt_Entidade", "lbl_Entidade")
            Case "frm_Integracao_Mivo_Entidade"
                Call Retornar("frm_Integracao_Mivorio_Tributario", "txt_Entidade", "lbl_Entidade")
            Case "frm_Importar_Arquivo_MFD_PDV_Cotepe_Entidades"
                Call Retornar("frm_Importar_Arquivo_MFD_PDV_Cotepe", "txt_Entidade", "lbl_Entidade")
            Case "frm_Importar_Arquiv_Entidade"
                Call Retornar("frm_Importar_Arquivo_MFD_PDV_Cotepe", "txt_Entidade", "lbl_Entidade")
            Case "frm_Importar_NFCeSAT_Entidades"
                Call Retornar("frm_Importar_NFCeSAT", "txt_Entidade", "lbl_Entidade")
            Case "frm_Importar_NFCeSA_Entidade"
                Call Retornar("frm_Importar_NFCeSAT", "txt_Entidade", "lbl_Entidade")
            Case "frm_Importar_SITEF_Cliente"
                Call Retornar("frm_Importar_SITEF", "txt_Cliente", "lbl_Cliente")
            Case "frm_Importar_Dados_Vendedor"
                Call Retornar("frm_Importar_Dados", "txt_Vendedor", "lbl_Vendedor")
        End Select
    End Sub

    ''' <summary>
    ''' The four hint texts follow the same cmb_Campos order as the cases in Comando_Pesquisa: 0
    ''' code, 1 name, 2 trade name, 3 CPF/CNPJ. Any other index leaves the status text unchanged.
    ''' </summary>
    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Código da Entidade."
            Case 1
                st_Pesquisa.Text = "Nome da Entidade."
            Case 2
                st_Pesquisa.Text = "Nome Fantasia da Entidade."
            Case 3
                st_Pesquisa.Text = "CPF/CNPJ da Entidade."
        End Select
    End Sub

End Class
