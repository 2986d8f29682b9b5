''' <summary>
''' Lists the sales of this PDV identified by the buyer's CPF/CNPJ in a period (PAF menu
''' Fiscal). frm_PesqEntidades fills txt_CPFCNPJ. Written from its callers.
''' </summary>
Public Class frm_Vendas_Identificadas_CPF_CNPJ

    Private Sub frm_Vendas_Identificadas_CPF_CNPJ_Load(sender As Object, e As EventArgs) Handles Me.Load
        txt_DtInicial.Text = Format(Date.Today.AddDays(1 - Date.Today.Day), "dd/MM/yyyy")
        txt_DtFinal.Text = Format(Date.Today, "dd/MM/yyyy")
    End Sub

    Private Sub btn_Cliente_Click(sender As Object, e As EventArgs) Handles btn_Cliente.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEntidades, "frm_Entidades")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Dim Documento As String = System.Text.RegularExpressions.Regex.Replace(txt_CPFCNPJ.Text, "[^0-9]", "")
            If Documento = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_CPFCNPJ, "CPF/CNPJ é Obrigatório")
                Exit Sub
            End If
            If Not IsDate(txt_DtInicial.Text) OrElse Not IsDate(txt_DtFinal.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "Período Inválido")
                Exit Sub
            End If
            Provider_Erro(frm_Principal.ErrorProvider, txt_CPFCNPJ, "")
            Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")

            Dim Ds_Pesquisa As New DataSet
            Loading_Inicia()
            Set_Data_Pesquisa("SELECT CD_PDV, NR_CUPOM_FISCAL, DT_LANCAMENTO, NR_CPFCNPJ, DS_ENTIDADE_PDV, VL_TOTAL_CUPOM FROM DBO.TBL_PDV " &
                              "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ") " &
                              "AND (REPLACE(REPLACE(REPLACE(NR_CPFCNPJ, '.', ''), '-', ''), '/', '') = '" & Documento & "') " &
                              "AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " &
                              "ORDER BY DT_LANCAMENTO, NR_CUPOM_FISCAL", Ds_Pesquisa, "TBL_PDV", 0L)
            dgv_Pesquisa.DataSource = Ds_Pesquisa.Tables("TBL_PDV")
            Loading_Fim()

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", vbInformation + vbOKOnly, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

End Class
