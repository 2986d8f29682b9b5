''' <summary>
''' Start form. Its log list and status label are where the driver modules report, and its menu
''' opens the test and programming forms.
''' </summary>
Public Class frm_ConfigECF_PDV

    Private Sub frm_ConfigECF_PDV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Carrega_XML_Login()
        Abre_Link()
        Get_Impressora()
    End Sub

    ''' <summary>
    ''' Reads the printer model as prjPDV's login does (the first child of pdv in config_pdv.xml,
    ''' beside the exe) and, for model 1, builds the PririroFiscal printer the forms use.
    ''' </summary>
    Private Sub Get_Impressora()
        Try
            Dim Arquivo As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "config_pdv.xml")
            If Not System.IO.File.Exists(Arquivo) Then Exit Sub
            Dim XmlDoc As New System.Xml.XmlDocument()
            XmlDoc.Load(Arquivo)
            Dim Nodo As System.Xml.XmlNode = XmlDoc.SelectSingleNode("//pdv")
            If Nodo IsNot Nothing AndAlso Nodo.HasChildNodes Then Codigo_Modelo_Impressora = CLng(Nodo.ChildNodes.Item(0).InnerText)
            If Codigo_Modelo_Impressora = 1 Then ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub frm_ConfigECF_PDV_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Fecha_Link()
    End Sub

    Private Sub mnu_Teste_ECF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Teste_ECF.Click
        frm_ECF_Teste.Show()
    End Sub

    Private Sub mnu_Programa_Aliquota_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Programa_Aliquota.Click
        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Aliquotas_ICMS)
    End Sub

    Private Sub mnu_Programa_Forma_Pagto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Programa_Forma_Pagto.Click
        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Forma_Pagamento)
    End Sub

    Private Sub mnu_Programa_Relatorio_Gerencial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Programa_Relatorio_Gerencial.Click
        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Relatorio_Gerencial)
    End Sub

    Private Sub mnu_Programa_Totalizador_Nao_Fiscal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Programa_Totalizador_Nao_Fiscal.Click
        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Totalizador_Nao_Fiscal)
    End Sub

    Private Sub mnu_Autoriza_Credito_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Autoriza_Credito.Click
        Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
    End Sub

End Class
