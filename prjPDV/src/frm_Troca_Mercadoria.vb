' Lets the operator enter or look up a sale number and print a merchandise-exchange receipt for
' it. The Search button opens the coupon search form, and then Localizar turns the shared
' Codigo_Pesquisado value into the number shown in ed_Lancamento. Localizar uses either the fiscal
' coupon counter or CD_PDV, depending on Codigo_Modelo_Impressora. Confirm requires a numeric
' entry, passes it to Gera_Comprovante_Troca_Mercadoria and clears the field. Load resets
' Codigo_Pesquisado to 0, and each handler sends exceptions to Trata_Erros with its own method
' name.
Imports Pririro.Fiscal.ECF
Imports Pririro.Fiscal.ECF.ImpressoraFiscal

Public Class frm_Troca_Mercadoria
    Dim ImpressoraECF As ImpressoraFiscal
    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
        Try
            ' IsNumeric is also False for blank text, so an empty field stops here with the
            ' warning.
            If IsNumeric(ed_Lancamento.Text) = False Then
                MsgBox("Número do Cupom Fiscal é Obrigatório.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Trim(ed_Lancamento.Text) <> "" Then
                Gera_Comprovante_Troca_Mercadoria(ed_Lancamento.Text, "")
            Else
                Gera_Comprovante_Troca_Mercadoria("", lbl_Cod_PDV.Text)
            End If
            ' Both fields are cleared only after the receipt call returns; if it throws, the catch
            ' skips this and the typed number stays for another try.
            ed_Lancamento.Text = ""
            lbl_Cod_PDV.Text = ""
            Exit Sub
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Troca_Mercadoria_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Troca_Mercadoria_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Codigo_Pesquisado = 0
            ImpressoraECF = ImpressoraFiscal.Construir()
            ' The notice is added in parentheses after the existing caption, so a title "Troca"
            ' becomes "Troca (notice)".
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    Private Sub txt_Documento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_Lancamento.KeyPress
        ' Enter moves focus the way Tab does. After that, only digits, Backspace and the comma get
        ' through, so keys such as letters or a minus sign are dropped before they reach the
        ' field.
        If e.KeyChar = Chr(Keys.Enter) Then
            SendKeys.Send("{TAB}")
            Exit Sub
        End If

        Select Case e.KeyChar
            Case "0" To "9"
                e.Handled = False
            Case Chr(Keys.Back)
                e.Handled = False
            Case ","
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        frm_Nome = Me.Name
        ' Localizar runs as soon as the search form returns, and it reads Codigo_Pesquisado as its
        ' input.
        Centra_Pesquisa(frm_PesqCupomFiscal, "frm_PesqCupomFiscal")
        Call Localizar()
    End Sub

    Private Sub Localizar()
        Dim SQL_Pesq As String
        Try
            ' While the value is 0, no query runs and the status bar is left unchanged.
            If Codigo_Pesquisado = 0 Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            ' DoEvents lets the status text paint before the query blocks the UI thread.
            Application.DoEvents()

            Dim Rst As ADODB.Recordset = New ADODB.Recordset
            Rst.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount below return the real row count instead of
            ' -1.
            Rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Both queries are limited to this machine's serial number, with single quotes
            ' doubled. For example, 57 on a Daruma model gives WHERE (NR_CONTADOR_CUPOM_FISCAL =
            ' 57) AND (NR_SERIE = '...').
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    SQL_Pesq = "SELECT CD_PDV, NR_CONTADOR_CUPOM_FISCAL FROM DBO.SEL_PDV WHERE " & _
                               "(NR_CONTADOR_CUPOM_FISCAL = " & Codigo_Pesquisado & ") " & _
                               "AND (NR_SERIE = '" & Replace(Nr_Fabricacao, "'", "''") & "')"
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe
                    SQL_Pesq = "SELECT CD_PDV, NR_CONTADOR_CUPOM_FISCAL FROM DBO.SEL_PDV WHERE " & _
                               "(CD_PDV = " & Codigo_Pesquisado & ") " & _
                               "AND (NR_SERIE = '" & Replace(Nr_Fabricacao, "'", "''") & "')"
            End Select

            ' The open is retried for as long as Get_DeadLock returns True. A False answer leaves
            ' the loop with the recordset unopened.
            Do
                Try
                    Rst.Open(SQL_Pesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    Exit Do
                Catch ex As Exception
                    If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, ex.Message) = True Then
                        Continue Do
                    Else
                        Exit Do
                    End If
                End Try
            Loop

            ' The value is reset here, so calling Localizar again without a new search stops at
            ' the guard above.
            Codigo_Pesquisado = 0
            SQL_Pesq = String.Empty
            If Rst.RecordCount > 0 Then
                ' The field is filled from the same column the query filtered on. A non-numeric
                ' value leaves the field as it was.
                Select Case Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                        If IsNumeric(Rst.Fields("NR_CONTADOR_CUPOM_FISCAL").Value) = True Then _
                            ed_Lancamento.Text = Rst.Fields("NR_CONTADOR_CUPOM_FISCAL").Value
                    Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe
                        If IsNumeric(Rst.Fields("CD_PDV").Value) Then _
                             ed_Lancamento.Text = Rst.Fields("CD_PDV").Value
                End Select
            End If
            ' State 1 means the recordset is open, so it is closed only when the retry loop
            ' actually opened it.
            If Rst.State = 1 Then Rst.Close()
            Rst = Nothing
            frm_Principal.st_Status.Text = "Pronto."
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
