''' <summary>
''' Management of this PDV's NFC-e: lists them from SEL_PDV_PESQUISA_NFCE by date and number, and
''' for the current row sends the XML by e-mail (frm_Email reads nomeArquivo, identificaNomeTela
''' and the row) or opens the number voiding (frm_NFCe_Inutilizacao reads the row); "Transmitir
''' Todas" sends the listed ones issued in contingency and not yet authorised (frm_NFCe_Transmitir
''' reads listaCupomTransmissao). Written from its callers, in the manner of frm_SATCFe_Gerenciamento.
''' </summary>
Public Class frm_NFCe_Gerenciamento

    ''' <summary>Key of the NFC-e whose XML goes with the e-mail.</summary>
    Public nomeArquivo As String = ""

    ''' <summary>Which action of this screen opened frm_Email.</summary>
    Public identificaNomeTela As String = ""

    ''' <summary>The receipts "Transmitir Todas" hands to frm_NFCe_Transmitir.</summary>
    Public listaCupomTransmissao As New List(Of Integer)

    Private Sub frm_NFCe_Gerenciamento_Load(sender As Object, e As EventArgs) Handles Me.Load
        txt_DtInicial.Text = Format(Date.Today, "dd/MM/yyyy")
        txt_DtFinal.Text = Format(Date.Today, "dd/MM/yyyy")
    End Sub

    Private Sub Carrega_Grid()
        Try
            Dim X_Filtro As String = "(DS_ESPECIE_NF = 'NFCE') AND (CD_PDV > 0) AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"

            If IsDate(txt_DtInicial.Text) AndAlso IsDate(txt_DtFinal.Text) Then
                X_Filtro = X_Filtro & " AND (DT_LANCAMENTO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND DT_LANCAMENTO < CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text).AddDays(1), "yyyy-MM-dd") & "', 102))"
            End If
            If Trim(txt_NrDocumento_Final.Text) <> "" Then
                X_Filtro = X_Filtro & " AND (NR_CUPOM_FISCAL BETWEEN " & CLng(Val(txt_NrDocumento_Inicial.Text)) & " AND " & CLng(Val(txt_NrDocumento_Final.Text)) & ")"
            End If

            Dim Ds_Pesquisa As New DataSet
            Loading_Inicia()
            Set_Data_Pesquisa("SELECT CD_PDV, NR_CUPOM_FISCAL, DT_LANCAMENTO, CD_CLIENTE, VL_TOTAL_CUPOM, CD_STATUS_NFE_RETORNO, DS_STATUS_NFE_RETORNO, NR_CHAVE_NFE, X_CUPOM_CONTINGENCIA " &
                              "FROM DBO.SEL_PDV_PESQUISA_NFCE WHERE (" & X_Filtro & ") ORDER BY CD_PDV DESC", Ds_Pesquisa, "SEL_PDV_PESQUISA_NFCE", 0L)
            dgv_Pesquisa.DataSource = Ds_Pesquisa.Tables("SEL_PDV_PESQUISA_NFCE")
            Loading_Fim()

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Carrega_Grid()
    End Sub

    Private Sub btn_Email_Click(sender As Object, e As EventArgs) Handles btn_Email.Click
        Try
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub
            nomeArquivo = dgv_Pesquisa.CurrentRow.Cells("NR_CHAVE_NFE").Value & ""
            identificaNomeTela = Me.Name & "_Danfe_NFCe"
            frm_Chamou = identificaNomeTela
            Gera_XML_Distribuicao(False, My.Application.Info.DirectoryPath)
            frm_Chamou = identificaNomeTela
            Centra_Pesquisa_Sem_Maximizar(frm_Email)
            identificaNomeTela = ""
            frm_Chamou = ""
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Inutilizar_Click(sender As Object, e As EventArgs) Handles btn_Inutilizar.Click
        Try
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub
            frm_Chamou = Me.Name
            Centra_Pesquisa_Sem_Maximizar(frm_NFCe_Inutilizacao)
            frm_Chamou = ""
            Carrega_Grid()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The listed receipts issued in contingency whose transmission is pending (no status, or one
    ''' other than 100 and 101, as the till's start counts them) sent through frm_NFCe_Transmitir.
    ''' </summary>
    Private Sub btnTransmitirTodas_Click(sender As Object, e As EventArgs) Handles btnTransmitirTodas.Click
        Try
            listaCupomTransmissao.Clear()
            For Each Linha As DataGridViewRow In dgv_Pesquisa.Rows
                Dim Status As Double = Val(Linha.Cells("CD_STATUS_NFE_RETORNO").Value & "")
                If Not IsDBNull(Linha.Cells("X_CUPOM_CONTINGENCIA").Value) AndAlso CBool(Linha.Cells("X_CUPOM_CONTINGENCIA").Value) AndAlso Status <> 100 AndAlso Status <> 101 Then
                    listaCupomTransmissao.Add(CInt(Linha.Cells("CD_PDV").Value))
                End If
            Next
            If listaCupomTransmissao.Count = 0 Then
                MsgBox("Nenhuma nota pendente para transmissão", MsgBoxStyle.Information, "Atenção")
                Exit Sub
            End If
            frm_Nome = Me.Name & "_TransmitirMultiplos"
            Centra_Pesquisa_Sem_Maximizar(frm_NFCe_Transmitir)
            Carrega_Grid()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

End Class
