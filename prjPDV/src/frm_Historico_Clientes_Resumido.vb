''' <summary>
''' Short history of one client, opened from frm_Clientes: the receivable titles and the PDV
''' sales of the client in txt_Entidade (which frm_PesqEntidades fills for the caller
''' "frm_Historico_Clientes_Resumido_Historico_Resumido"). Written from its callers.
''' </summary>
Public Class frm_Historico_Clientes_Resumido

    Private Sub frm_Historico_Clientes_Resumido_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If IsNumeric(frm_Clientes.lbl_Cod.Text) Then
                txt_Entidade.Text = frm_Clientes.lbl_Cod.Text
                Carrega_Historico()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Carrega_Historico()
        Try
            If Not IsNumeric(txt_Entidade.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Cliente é Obrigatório")
                Exit Sub
            End If
            Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")

            Dim Cliente As Long = CLng(txt_Entidade.Text)
            lbl_Entidade.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ENTIDADE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cliente, "", "", False) & ""

            Dim Ds_Historico As New DataSet
            Loading_Inicia()
            Set_Data_Pesquisa("SELECT CD_LANCAMENTO, NR_DOCUMENTO, NR_PARCELA, DT_EMISSAO, DT_LANCAMENTO, VL_TITULO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " &
                              "WHERE (CD_CLIENTE = " & Cliente & ") ORDER BY DT_LANCAMENTO DESC", Ds_Historico, "TBL_FINANCEIRO_TITULOS_ARECEBER", 0L)
            Set_Data_Pesquisa("SELECT CD_PDV, NR_CUPOM_FISCAL, DT_LANCAMENTO, VL_TOTAL_CUPOM FROM DBO.TBL_PDV " &
                              "WHERE (CD_CLIENTE = " & Cliente & ") ORDER BY DT_LANCAMENTO DESC", Ds_Historico, "TBL_PDV", 0L)
            dgv_Titulos.DataSource = Ds_Historico.Tables("TBL_FINANCEIRO_TITULOS_ARECEBER")
            dgv_Vendas.DataSource = Ds_Historico.Tables("TBL_PDV")
            Loading_Fim()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        Try
            frm_Nome = Me.Name & "_Historico_Resumido"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Entidades")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Carrega_Historico()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

End Class
