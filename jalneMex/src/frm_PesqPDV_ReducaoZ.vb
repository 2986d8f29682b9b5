' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqPDV_ReducaoZ
    Inherits frm_PesqBase

    ''' <summary>
    ''' The search reads the table directly, so the view and the table carry the same name. The
    ''' description column here is the movement date, not a text field.
    ''' </summary>
    Protected Overrides ReadOnly Property Visao As String
        Get
            Return "TBL_PDV_REDUCAO_Z"
        End Get
    End Property

    Protected Overrides ReadOnly Property Tabela As String
        Get
            Return "TBL_PDV_REDUCAO_Z"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Codigo As String
        Get
            Return "CD_LANCAMENTO"
        End Get
    End Property

    Protected Overrides ReadOnly Property Coluna_Descricao As String
        Get
            Return "DT_MOVIMENTO"
        End Get
    End Property

    Protected Overrides Function Comando_Pesquisa() As String
        Dim Filtro As String
        Dim Comando As String

        Filtro = "(CD_LANCAMENTO > 0)"

        If Trim(txt_Texto.Text) <> "" Then
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Both fields are numeric and use the same Val, Str and Trim steps, so "Z3"
                    ' reads as 0 and matches nothing.
                    Filtro = Filtro + " AND (CD_LANCAMENTO =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                Case 1
                    ' The Z counter is matched exactly, so the prefix or contains choice has no
                    ' effect on this field.
                    Filtro = Filtro + " AND (NR_CONTADOR_REDUCAO_Z =" + Trim(Str(Val(txt_Texto.Text))) + ")"
            End Select
        End If

        ' The caller asks for a printer first: only the reductions of that printer are listed.
        Dim Tela As Form = Application.OpenForms(frm_Chamou)
        ' Each txt_Impressora found on the open caller adds one AND clause: "15" gives "AND
        ' (CD_IMPRESSORA = 15)", and empty text gives 0. If no form is open under the caller key,
        ' reductions of every printer are listed.
        If Tela IsNot Nothing Then
            For Each Impressora As Control In Tela.Controls.Find("txt_Impressora", True)
                Filtro = Filtro + " AND (CD_IMPRESSORA = " & CLng(Val(Impressora.Text)) & ")"
            Next
        End If

        If cmb_Metodo.SelectedIndex = 1 Then
            Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
        End If

        Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

        ' The newest movement date comes first, whereas the other searches order by code.
        Comando = "SELECT * FROM DBO.TBL_PDV_REDUCAO_Z WHERE (" + Filtro + ") ORDER BY DT_MOVIMENTO DESC"

        Return Comando
    End Function

    Protected Overrides Sub Retornar_Chamador()
        ' Only one caller key receives a reduction; any other key gets nothing back.
        Select Case frm_Chamou
            Case "frm_Importar_Arquivo_MFD_PDV_Cotepe"
                Call Retornar("frm_Importar_Arquivo_MFD_PDV_Cotepe", "txt_ReducaoZ", "lbl_ReducaoZ")
        End Select
    End Sub

    Protected Overrides Sub Mostra_Dica_Campo()
        Select Case cmb_Campos.SelectedIndex
            Case 0
                st_Pesquisa.Text = "Código da Redução Z."
            Case 1
                st_Pesquisa.Text = "Contador de Reduções Z."
        End Select
    End Sub

End Class
