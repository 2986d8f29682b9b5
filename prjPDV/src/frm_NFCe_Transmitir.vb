''' <summary>
''' Sends NFC-e to the tax authority by hand. The caller says what to send in frm_Nome: the
''' current sale of frm_Principal ("_Transmitir"), its cancellation ("_Cancelar") or every receipt
''' listed in the calling window's listaCupomTransmissao ("_TransmitirMultiplos": frm_NFCe_Gerenciamento
''' or frm_SATCFe_Gerenciamento). The callers
''' read the outcome from TBL_PDV afterwards. The freight mode comes from frm_PesqPadrao
''' ("frm_NFCe_Transmitir_Frete"). Written from its callers.
''' </summary>
Public Class frm_NFCe_Transmitir

    Dim Ds_Chamou As String = ""

    ''' <summary>The receipts of "_TransmitirMultiplos", from the window that called.</summary>
    Private Function Lista() As List(Of Integer)
        Return If(Ds_Chamou.StartsWith("frm_NFCe_Gerenciamento"), frm_NFCe_Gerenciamento.listaCupomTransmissao, frm_SATCFe_Gerenciamento.listaCupomTransmissao)
    End Function

    Private Sub frm_NFCe_Transmitir_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Ds_Chamou = frm_Nome
            If Ds_Chamou.EndsWith("_Cancelar") Then
                lbl_Info.Text = "Cancelamento da NFC-e " & frm_Principal.st_PDV.Text & "."
            ElseIf Ds_Chamou.EndsWith("_TransmitirMultiplos") Then
                lbl_Info.Text = Lista().Count & " NFC-e a Transmitir."
            Else
                lbl_Info.Text = "Transmissão da NFC-e " & frm_Principal.st_PDV.Text & "."
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Frete_Click(sender As Object, e As EventArgs) Handles btn_Frete.Click
        Try
            frm_Nome = Me.Name & "_Frete"
            Centra_Pesquisa(frm_PesqPadrao, "")
            frm_Nome = Ds_Chamou
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>Sends one receipt; True when the authority authorised it (cStat 100).</summary>
    Private Function Transmitir(Cod_Pdv As Long) As Boolean
        If IsNumeric(txt_Frete.Text) Then
            CnBanco.Execute("UPDATE DBO.TBL_PDV SET CD_FRETE = " & CLng(txt_Frete.Text) & " WHERE CD_PDV = " & Cod_Pdv)
        End If

        Dim Nota As New nfe
        Dim Retorno As New nMivorio_NFe.nMivorio_NFe
        Nota.XML_NFCe(Retorno, Cod_Pdv, False, NR_TOKEN, NR_TOKEN_CSC, 0, False)
        GravarMD5(String.Format("CD_PDV = {0}", Cod_Pdv), "TBL_PDV", "")

        If Retorno.Util.Validacoes.Sucesso_Solicitacao AndAlso Retorno.Util.Validacoes.Retorno_Protocolo.cStat = "100" Then Return True
        MsgBox(Retorno.Util.Validacoes.Retorno_Protocolo.Mensagem_Retorno, vbExclamation, My.Application.Info.Title)
        Return False
    End Function

    Private Sub btn_Transmitir_Click(sender As Object, e As EventArgs) Handles btn_Transmitir.Click
        Try
            Loading_Inicia()
            If Ds_Chamou.EndsWith("_Cancelar") Then
                Dim Chave As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CHAVE_NFE", "TBL_PDV", "CD_PDV = " & Val(frm_Principal.st_PDV.Text), "", "", False) & ""
                Dim Nota As New nfe
                Nota.XML_Cancelamento_Evento(frm_Principal.st_PDV.Text, Chave, 5)
                GravarMD5(String.Format("CD_PDV = {0}", frm_Principal.st_PDV.Text), "TBL_PDV", "")
            ElseIf Ds_Chamou.EndsWith("_TransmitirMultiplos") Then
                Dim Autorizadas As Integer = 0
                For Each Cod_Pdv As Integer In Lista()
                    lbl_Info.Text = "Aguarde... Transmitindo NFC-e " & Cod_Pdv & "."
                    Application.DoEvents()
                    If Transmitir(Cod_Pdv) Then Autorizadas += 1
                Next
                MsgBox(Autorizadas & " de " & Lista().Count & " NFC-e Autorizadas.", vbInformation, My.Application.Info.Title)
            Else
                If Transmitir(CLng(frm_Principal.st_PDV.Text)) Then
                    MsgBox("NFC-e Autorizada.", vbInformation, My.Application.Info.Title)
                End If
            End If
            Loading_Fim()
            Me.Close()
        Catch ex As Exception
            Loading_Fim()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

End Class
