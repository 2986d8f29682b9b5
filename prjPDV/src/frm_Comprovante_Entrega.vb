' Takes a fiscal coupon number, typed or found through a search, and passes it or a register code
' to Gera_Comprovante_Entrega. Load builds the fiscal printer object. The search button opens the
' coupon search form, and Localizar reads its pick from the shared Codigo_Pesquisado and resets it
' to 0. lbl_Cod_PDV keeps the register code from the last lookup. Any edit to the number blanks
' it, so Confirm then falls back to the typed number.
Imports System.Windows.Forms
Imports ADODB
Imports Pririro.Fiscal.ECF

Public Class frm_Comprovante_Entrega

    ''' <summary>
    ''' Built in Load by ImpressoraFiscal.Construir.
    ''' </summary>
    Dim ImpressoraECF As ImpressoraFiscal

    ''' <summary>
    ''' The coupon field must be numeric even after a lookup. A register code from a lookup wins
    ''' over the typed number. Both fields are cleared after the call so the next receipt starts
    ''' empty.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            If Not IsNumeric(ed_Lancamento.Text) Then
                MsgBox("Número do Cupom Fiscal é Obrigatório.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If
            If Trim(lbl_Cod_PDV.Text) <> "" Then
                Gera_Comprovante_Entrega(lbl_Cod_PDV.Text, "")
            Else
                Gera_Comprovante_Entrega("", ed_Lancamento.Text)
            End If
            ed_Lancamento.Text = ""
            lbl_Cod_PDV.Text = ""
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Comprovante_Entrega_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Comprovante_Entrega_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ImpressoraECF = ImpressoraFiscal.Construir()

            lbl_Cod_PDV.Text = ""
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        ' Dispose closes the form and frees it, so the next opening builds a new instance and runs
        ' Load again.
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Lets through only digits, backspace and comma, so "12a" arrives as "12". Enter moves focus
    ''' to the next control.
    ''' </summary>
    Private Sub txt_Documento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Lancamento.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            SendKeys.Send("{TAB}")
        Else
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
        End If
    End Sub

    Private Sub ed_Lancamento_TextChanged(sender As Object, e As EventArgs) Handles ed_Lancamento.TextChanged
        ' A typed number no longer matches the register code from an earlier lookup.
        lbl_Cod_PDV.Text = ""
    End Sub

    ''' <summary>
    ''' frm_Nome is set to this form's name before the search form is shown. Localizar then reads
    ''' what the search left in Codigo_Pesquisado.
    ''' </summary>
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        frm_Nome = Me.Name
        Centra_Pesquisa(frm_PesqCupomFiscal, "frm_PesqCupomFiscal")
        Localizar()
    End Sub

    Private Sub Localizar()
        Try
            ' A zero code means there is nothing to look up, so no query is sent.
            If Codigo_Pesquisado = 0 Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            ' Lets the status text paint before the query blocks the UI thread.
            Application.DoEvents()

            Dim Sql As String
            Dim loRs As New Recordset

            loRs.ActiveConnection = CnBanco
            loRs.CursorLocation = CursorLocationEnum.adUseClient

            ' The one value is matched against both the coupon counter and the register code. Only
            ' the first returned row is read, so the register-code match, what the search hands
            ' back, comes first.
            Sql = "SELECT CD_PDV, NR_CONTADOR_CUPOM_FISCAL" _
            & " FROM DBO.SEL_PDV" _
            & " WHERE (NR_CONTADOR_CUPOM_FISCAL = " & Codigo_Pesquisado & ")" _
            & " OR (CD_PDV = " & Codigo_Pesquisado & ")" _
            & " ORDER BY CASE WHEN CD_PDV = " & Codigo_Pesquisado & " THEN 0 ELSE 1 END"

            ' Retries the open while Get_DeadLock returns True. Any other result stops retrying.
            While True
                Try
                    loRs.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Exit While
                Catch ex As Exception

                    If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, ex.Message) Then Exit While
                End Try
            End While

            ' Reset so a later Localizar without a new search does nothing.
            Codigo_Pesquisado = 0
            Sql = String.Empty

            If loRs.RecordCount > 0 Then
                If IsNumeric(loRs.Fields("NR_CONTADOR_CUPOM_FISCAL").Value) Then
                    ' The text box must be written before the label. Its TextChanged handler
                    ' blanks lbl_Cod_PDV, which would wipe a code set first.
                    ed_Lancamento.Text = loRs.Fields("NR_CONTADOR_CUPOM_FISCAL").Value
                End If
                If IsNumeric(loRs.Fields("CD_PDV").Value) Then
                    lbl_Cod_PDV.Text = loRs.Fields("CD_PDV").Value
                End If
            End If
            loRs.Close()
            loRs = Nothing

            ' Reached only when nothing above threw. Otherwise the status keeps the waiting
            ' message.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
