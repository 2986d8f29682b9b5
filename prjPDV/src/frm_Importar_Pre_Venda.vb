' Lets the operator choose a pre-sale, either by typing its code or through a search dialog, and
' hands it back to the caller. The confirm button checks that the code parses as a Long, that the
' pre-sale exists, that it was not merged earlier and that the stock check passes. Only then does
' it store the code in the shared Codigo_Pesquisado and dispose the form. The search path opens
' the search form first, then Localizar reads the code that form left in Codigo_Pesquisado and
' clears it.
Imports ADODB

Imports Pririro.Fiscal.ECF

Public Class frm_Importar_Pre_Venda

    Private ImpressoraECF As ImpressoraFiscal

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click

        Dim Rst_Registro As New ADODB.Recordset

        Try

            ' This only checks that the text parses as a Long, so a code containing a comma, which
            ' the KeyPress filter allows, is rejected here.
            If Not Long.TryParse(Me.txt_Codigo.Text, Nothing) Then
                MsgBox("O Código da Pré-Venda é Obrigatório.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' The text is known to parse as a Long at this point, so it goes into the filter as a
            ' bare number.
            If Busca_Count("TBL_PDV_PRE_VENDA", "CD_PRE_VENDA = " & Me.txt_Codigo.Text) <= 0 Then
                MsgBox("Nenhuma Pré-Venda com o Código Solicitado.!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Pré-Venda Mesclada."
            ' DoEvents lets the status bar repaint before the lookup blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            ' A truthy merged flag rejects a pre-sale that was already merged into another one.
            If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "X_PRE_VENDA_MESCLADA", "TBL_PDV_PRE_VENDA", "CD_PRE_VENDA = " & Me.txt_Codigo.Text, "", "", False) Then
                MsgBox("PRÉ-VENDA INFORMADA FOI MESCLADA ANTERIORMENTE!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            If Not Valida_Estoque_Importacao(Me.txt_Codigo.Text, 0) Then Exit Sub

            ' The caller reads Codigo_Pesquisado after the form is disposed, so it must be set
            ' before Dispose.
            Codigo_Pesquisado = CLng(Me.txt_Codigo.Text)

            Me.Dispose()

        Catch ex As Pririro.PririroException
            ' Only PririroException is caught here, so other exceptions leave the handler.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Importar_Pre_Venda_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            ImpressoraECF = ImpressoraFiscal.Construir()

            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    Private Sub txt_Codigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Codigo.KeyPress

        ' Enter moves focus to the next control instead of being typed.
        If e.KeyChar = ChrW(13) Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
            Exit Sub
        End If

        ' Only digits, backspace and comma reach the textbox; every other key is swallowed.
        Select Case e.KeyChar
            Case "0"c To "9"c
                e.Handled = False
            Case ChrW(Keys.Back)
                e.Handled = False
            Case ","c
                e.Handled = False
            Case Else
                e.Handled = True
        End Select

    End Sub

    Private Sub btn_Mesclar_Click(sender As Object, e As EventArgs) Handles btn_Mesclar.Click

        CentraMDIFilho_Modal(frm_Mesclar_PreVenda, 1)

    End Sub

    Private Sub btn_Pesquisa_Click(sender As Object, e As EventArgs) Handles btn_Pesquisa.Click
        ' frm_Nome tells the search form which form opened it, and Localizar then uses whatever
        ' code it left in Codigo_Pesquisado.
        frm_Nome = Me.Name
        Centra_Pesquisa(frm_PesqPreVenda, "frm_PesqPreVenda")

        Localizar()

    End Sub

    Private Sub Localizar()

        Try

            ' Zero means there is no code to look up, so the textbox is left untouched.
            If Codigo_Pesquisado = 0 Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            System.Windows.Forms.Application.DoEvents()

            Dim Rst_Registro As New ADODB.Recordset
            Dim Sql_Executa As String

            Rst_Registro.ActiveConnection = cnBanco
            ' A client-side cursor makes RecordCount meaningful for the emptiness check below.
            Rst_Registro.CursorLocation = CursorLocationEnum.adUseClient

            Sql_Executa = "SELECT CD_PRE_VENDA FROM DBO.SEL_PDV_PRE_VENDA WHERE (CD_PRE_VENDA = " & Codigo_Pesquisado & ")"

            ' Leaves the loop when the open succeeds or when Get_DeadLock returns False; a True
            ' result retries the open.
            Do While True
                Try
                    Rst_Registro.Open(Sql_Executa, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Exit Do

                Catch ex As Exception
                    If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, ex.Message) Then Exit Do
                End Try
            Loop

            ' The shared code is cleared right after the query so a later search cannot reuse it.
            Codigo_Pesquisado = Nothing
            Sql_Executa = ""

            If Rst_Registro.RecordCount <= 0 Then
                Rst_Registro.Close()
                Exit Sub
            End If

            If IsNumeric(Rst_Registro.Fields("CD_PRE_VENDA").Value) Then
                Me.txt_Codigo.Text = Rst_Registro.Fields("CD_PRE_VENDA").Value
            End If

            Rst_Registro.Close()
            Rst_Registro = Nothing
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

End Class
