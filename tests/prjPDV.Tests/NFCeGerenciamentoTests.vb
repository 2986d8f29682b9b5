Imports Xunit

''' <summary>
''' frm_NFCe_Gerenciamento behind the licence check (Programa): its search lists the NFC-e receipts
''' of the period typed in, read through Set_Data_Pesquisa and the OLE DB stand-in.
''' </summary>
Public Class NFCeGerenciamentoTests

    Private Shared Sub Listar(Logon As Form)
        Dim Programa_ = GetType(prj_PDV.frm_Principal).Assembly
        Dim Variaveis = Programa_.GetType("prj_PDV.Variaveis")
        Variaveis.GetField("Codigo_Empresa").SetValue(Nothing, 1)
        Variaveis.GetField("Codigo_Filial").SetValue(Nothing, 1)
        Dim Banco = CType(Programa_.GetType("prj_PDV.ConexaoBd").GetField("CnBanco").GetValue(Nothing), ADODB.Connection)
        Banco.Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (990002, 990003)")
        ' Till 1 is the seed's NFC-e till; the second receipt falls outside the period.
        Banco.Execute("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, NR_CUPOM_FISCAL, DT_LANCAMENTO) VALUES (990002, 1, 1, 1, 77, '2024-03-05'), (990003, 1, 1, 1, 78, '2024-04-05')")
        Try
            Dim Tela As New prj_PDV.frm_NFCe_Gerenciamento
            Tela.Show()
            Tela.Controls.Find("txt_DtInicial", True)(0).Text = "01/03/2024"
            Tela.Controls.Find("txt_DtFinal", True)(0).Text = "31/03/2024"
            CType(Tela.Controls.Find("btn_Pesquisar", True)(0), Button).PerformClick()
            For Each Linha As DataGridViewRow In CType(Tela.Controls.Find("dgv_Pesquisa", True)(0), DataGridView).Rows
                Programa.Anotar("Cupom " & CStr(Linha.Cells("NR_CUPOM_FISCAL").Value))
            Next
            Tela.Close()
        Finally
            Banco.Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (990002, 990003)")
        End Try
    End Sub

    <Fact>
    Public Sub Pesquisa_ListaCuponsDoPeriodo()
        Dim Textos = Programa.Executar(AddressOf Listar)
        Assert.Equal({"Cupom 77"}, Textos.Where(Function(t) t.StartsWith("Cupom ")))
    End Sub

End Class
