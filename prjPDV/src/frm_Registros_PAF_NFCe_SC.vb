' This dialog collects a date range and a radio-button choice, then asks GeracaoRegistrosPaf to
' produce a PAF-NFCe register file, showing its path and opening it on success. On load, both
' dates start as the server login date. Each date box advances focus on Enter, filters keystrokes
' through Numeros, and is reformatted by Format_Data on Validating. Generation re-checks the dates
' itself, because Validating lets an empty box through. Ctrl+Shift+F12 starts a second kind of
' generation through another GeracaoRegistrosPaf constructor, and handler errors go to Trata_Erros
' with the method's name.
Imports System.IO

Public Class frm_Registros_PAF_NFCe_SC

#Region "Implementations"

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click

        GerarRegistrosPafNfceSc()

    End Sub

#End Region

#Region "Functions"

    Public Sub GerarRegistrosPafNfceSc()

        ' The second button is the default, so pressing Enter on the prompt answers No and nothing
        ' is generated.
        If MsgBox("Confirma geração do arquivo PAF-NFCe?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
            Exit Sub
        End If

        Try

            ' Both IsDate checks run before the CDate comparison, so CDate only ever sees valid
            ' date text and cannot throw here.
            If Not IsDate(txt_DtInicial.Text) Then
                MsgBox("A DATA INICIAL É OBRIGATÓRIO.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Not IsDate(txt_DtFinal.Text) Then
                MsgBox("A DATA FINAL É OBRIGATÓRIO.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The raw texts are passed, not parsed dates, and the fourth argument is whether
            ' rbDavEmitido is checked.
            Dim registrosPaf As New GeracaoRegistrosPaf("2.00", txt_DtInicial.Text, txt_DtFinal.Text, rbDavEmitido.Checked)

            ' A False result from Gerar ends the method silently, and any message about it must
            ' come from GeracaoRegistrosPaf.
            If registrosPaf.Gerar Then

                MsgBox($"Arquivo gerado com sucesso.{ vbNewLine }{ vbNewLine }CAMINHO: { registrosPaf.ObterCaminhoArquivoRegistroPaf }", vbInformation, My.Application.Info.Title)

                ' Starting a process on a file path opens the file with the program associated
                ' with its extension.
                Process.Start(registrosPaf.ObterCaminhoArquivoRegistroPaf)

            End If

            Exit Sub

        Catch ex As Exception

            ' Unlike the event handlers, this passes an empty string rather than Me.Name as the
            ' form argument.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)

        End Try

    End Sub


    ''' <summary>
    ''' Builds the path from the PafEcf folder, Nr_Codigo_Nacional_ECF, the last 14 characters of
    ''' Nr_Fabricacao and the final date with "/", ":" and spaces removed, so "dd/mm/aaaa hh:mm"
    ''' becomes "ddmmaaaahhmm"; nothing happens if that file does not exist.
    ''' </summary>
    Private Sub Assina_Registros()

        Try

            If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & Nr_Codigo_Nacional_ECF & Strings.Right(Nr_Fabricacao, 14) & Replace(Replace(Replace(txt_DtFinal.Text, "/", ""), ":", ""), " ", "") & ".txt") Then
                Dim Ds_Arquivo As String
                ' A 256-character buffer is passed to generateEAD as its output argument.
                Ds_Arquivo = Space(256)

                iRetorno = Pririro_ECF.generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\" & Nr_Codigo_Nacional_ECF & Strings.Right(Nr_Fabricacao, 14) & Replace(Replace(Replace(txt_DtFinal.Text, "/", ""), ":", ""), " ", "") & ".txt", Ds_Chave_Publica, Ds_Chave_Privada, Ds_Arquivo, 1)

                ' A zero return only shows a message, and the file is still opened afterwards.
                If iRetorno = 0 Then
                    MsgBox("ERRO DE EXECUÇÃO!", MsgBoxStyle.Information, "ATENÇÃO")
                End If

                System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\PafEcf\" & Nr_Codigo_Nacional_ECF & Strings.Right(Nr_Fabricacao, 14) & Replace(Replace(Replace(txt_DtFinal.Text, "/", ""), ":", ""), " ", "") & ".txt")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try

    End Sub

#End Region

#Region "Events"

    Private Sub frm_Registros_PAF_ECF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            ' Enter_Tab receives every key pressed on the form.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Registros_PAF_NFCe_SC_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Call Type_Cast(Me)

            ' Both boxes get the same value, so the default range covers a single day.
            txt_DtInicial.Text = Dt_Servidor_Login
            txt_DtFinal.Text = Dt_Servidor_Login

            rbDavEmitido.Checked = True

            ' The title is extended with the message in parentheses only when frm_Principal
            ' supplies a non-empty one.
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = $"{ Me.Text } ({ frm_Principal.mensagemPadraoPafNFCe })"
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(txt_DtInicial, "Data Inicial.", 1)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' Enter first moves focus on, then the key is replaced by the character whose code Numeros
        ' returns for it.
        If e.KeyChar = ControlChars.Cr Then SendKeys.Send("{TAB}")
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating

        Try

            ' An empty box passes validation here, and GerarRegistrosPafNfceSc rejects it later.
            If Trim(txt_DtInicial.Text) = "" Then
                Exit Sub
            End If

            ' When Format_Data reports failure, e.Cancel keeps focus in the box.
            If Not CBool(Format_Data(txt_DtInicial, txt_DtInicial.Text)) Then
                e.Cancel = True
                Exit Sub
            End If

            Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")

            ' Each time the initial date validates, the final date is reset to the same day, so
            ' the final date must be set after the initial one.
            txt_DtFinal.Text = txt_DtInicial.Text

            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", vbExclamation, My.Application.Info.Title)
                e.Cancel = True
                Exit Sub
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(txt_DtFinal, "Data Final.", 1)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        If e.KeyChar = ControlChars.Cr Then SendKeys.Send("{TAB}")
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating

        Try

            If Trim(txt_DtFinal.Text) = "" Then
                Exit Sub
            End If

            ' Format_Data's result is converted with CBool, and a failure cancels leaving the box,
            ' as for the initial date.
            If Not CBool(Format_Data(txt_DtFinal, txt_DtFinal.Text)) Then
                e.Cancel = True
                Exit Sub
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
            End If

            ' The IsDate guard skips the comparison while the initial box is empty or invalid, so
            ' CDate is only applied to valid text.
            If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", vbExclamation, My.Application.Info.Title)
                e.Cancel = True
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Registros_PAF_ECF_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try
            ' Requires Ctrl, Shift and F12 together, followed by a Yes on the confirmation box.
            If e.Control And e.Shift And e.KeyCode = Keys.F12 Then
                If MessageBox.Show("Confirma a utilização da função de Testes Limpar Evidências?", "Title", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                    AcionaAtalhoLimparEvidenciasPAF()
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Metodos de apoio"

    Private Sub AcionaAtalhoLimparEvidenciasPAF()

        ' Uses a different constructor, which takes the two date texts followed by three flags.
        Dim geracaoRegistros As New GeracaoRegistrosPaf(txt_DtInicial.Text, txt_DtFinal.Text, True, False, True)

        ' The result of Gerar is ignored here, so no path is shown and no file is opened.
        geracaoRegistros.Gerar()

    End Sub

#End Region

End Class
