Partial Public Class frm_Principal

    ''' <summary>
    ''' Brings back the items of the sale still open at this till (st_PDV) after the program or the
    ''' printer was restarted: the item grid is read again from TBL_PDV_ITENS and the totals are
    ''' recalculated, so the sale goes on where it stopped. With no open sale nothing is loaded.
    ''' </summary>
    Public Sub Montar_Itens_Perdidos_Global()
        Try
            If Not IsNumeric(st_PDV.Text) OrElse CLng(st_PDV.Text) <= 0 Then Exit Sub

            st_Status.Text = "Aguarde... Carregando Itens do Cupom em Aberto."
            Application.DoEvents()

            Carrega_Grid()
            If dgv_Produtos.RowCount > 0 Then
                Atualiza_SubTotal()
                lbl_Produto.Text = CStr(dgv_Produtos.Rows(dgv_Produtos.RowCount - 1).Cells("DS_MATERIAL").Value)
            End If

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Snapshot of the till screen's fields for the change log of the sale (TBL_PDV) that
    ''' Grava_Vetor_Dados_Tela writes; Ds_Metodo is the routine that changed the sale.
    ''' </summary>
    Private Function CarregaVetorDadosTela(ByVal Ds_Metodo As String) As String()
        st_Status.Text = "Aguarde... Carregando Dados da Tela - " & Ds_Metodo
        Return Carrega_Vetor_Dados_Tela(Me)
    End Function

    ''' <summary>
    ''' The first snapshot of a sale: the same fields with no values, so the first change is
    ''' logged against blanks.
    ''' </summary>
    Private Function CarregaVetorDadosTelaDefault() As String()
        Dim Vetor() As String = Carrega_Vetor_Dados_Tela(Me)
        For i As Integer = 0 To Vetor.Length - 1
            If Vetor(i) <> Nothing Then Vetor(i) = "Separa_Nome_Campo" & Split(Vetor(i), "Separa_Nome_Campo")(1)
        Next
        Return Vetor
    End Function

    ''' <summary>
    ''' A message of the till: Tipo 1 information, 2 warning, 3 error.
    ''' </summary>
    Private Sub Mensagem_Padrao(ByVal Mensagem As String, ByVal Tipo As Integer)
        lbl_Produto.Text = Mensagem
        MsgBox(Mensagem, Choose(Math.Min(Math.Max(Tipo, 1), 3), MsgBoxStyle.Information, MsgBoxStyle.Exclamation, MsgBoxStyle.Critical), My.Application.Info.Title)
    End Sub

End Class
