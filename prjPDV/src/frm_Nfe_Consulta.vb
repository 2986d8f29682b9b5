''' <summary>
''' Opens the public tax-authority page the caller asks for, in frm_Nome: the NF-e service
''' availability ("_Disponibilidade"), the list of web services ("_WebService"), the Simples
''' Nacional consult (frm_Clientes) or the NF-e consult (frm_Notas_Faturamento,
''' frm_Outras_Notas). The callers copy the key or CNPJ to the clipboard to be pasted on the page.
''' Written from its callers.
''' </summary>
Public Class frm_Nfe_Consulta

    Private Sub frm_Nfe_Consulta_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Dim Endereco As String

            If frm_Nome.EndsWith("_Disponibilidade") Then
                Endereco = "https://www.nfe.fazenda.gov.br/portal/disponibilidade.aspx"
            ElseIf frm_Nome.EndsWith("_WebService") Then
                Endereco = "https://www.nfe.fazenda.gov.br/portal/webServices.aspx"
            ElseIf frm_Nome = "frm_Clientes" Then
                Endereco = "https://consopt.www8.receita.fazenda.gov.br/consultaoptantes"
            Else
                Endereco = "https://www.nfe.fazenda.gov.br/portal/consultaRecaptcha.aspx?tipoConsulta=resumo"
            End If

            web_Navegador.Navigate(Endereco)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Nfe_Consulta_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        frm_Nome = String.Empty
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

End Class
