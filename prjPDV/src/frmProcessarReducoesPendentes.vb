' Lets the user choose the date range of Z reductions to process for the current printer and hands
' it back to frm_Principal. On load, both date boxes are filled with the earliest and latest
' DT_CADASTRO of TBL_PDV_REDUCAO_Z rows that are not yet transmitted (X_TRANSMITIDA = 0) and fall
' within the last 15 days. Each box passes keystrokes through Funcoes.Numeros and is checked by
' Format_Data when it is validated. Processar writes both dates, converted by
' FormatarDataUniversal, into frm_Principal.dataInicialRZ and dataFinalRZ, then closes the form,
' so the caller reads those fields afterwards.
Imports System.ComponentModel
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Utilitarios

Public Class frmProcessarReducoesPendentes

    Private Sub txtDataInicialGotFocus( sender As Object,  e As EventArgs) Handles txtDataInicial.GotFocus
        ComFocus(Me.txtDataInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txtDataInicialLostFocus( sender As Object,  e As EventArgs) Handles txtDataInicial.LostFocus
        SemFocus(Me.txtDataInicial, 1)
    End Sub

    Private Sub txtDataInicialKeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDataInicial.KeyPress
        ' The typed character's code is passed through Funcoes.Numeros, and the returned code
        ' replaces the key the box receives.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_Validating( sender As Object,  e As CancelEventArgs) Handles txtDataInicial.Validating

        Try
            ' An empty box only flags the error provider and does not cancel, so focus can still
            ' leave. Only non-blank text that Format_Data rejects sets e.Cancel and keeps focus in
            ' the box.
            If Me.txtDataInicial.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txtDataInicial, "A Data inicial é Obrigatório.")
            Else
                If Trim(Me.txtDataInicial.Text) <> "" AndAlso Not CBool(Format_Data(Me.txtDataInicial, Me.txtDataInicial.Text)) Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txtDataFinalGotFocus( sender As Object,  e As EventArgs) Handles txtDataFinal.GotFocus, txtDataInicial.GotFocus
        ComFocus(txtDataFinal, "Data Final.", 0)
    End Sub

    Private Sub txtDataFinalLostFocus( sender As Object,  e As EventArgs) Handles txtDataFinal.LostFocus
        SemFocus(Me.txtDataFinal, 1)
    End Sub

    Private Sub txtDataFinalKeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDataFinal.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txtDataFinalValidating( sender As Object,  e As System.ComponentModel.CancelEventArgs) Handles txtDataFinal.Validating

        Try
            If Me.txtDataFinal.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txtDataFinal, "A Data Final é Obrigatória.")
            Else
                If Trim(Me.txtDataFinal.Text) <> "" AndAlso Not CBool(Format_Data(Me.txtDataFinal, Me.txtDataFinal.Text)) Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frmProcessarReducoesPendentes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dataBase = Now.Date
        ' The window starts 15 days before today. The date is sent as yyyyMMdd, and SQL Server
        ' style 103 returns the MIN and MAX results as dd/mm/yyyy text for the boxes.
        dataBase = dataBase.AddDays(-15)

        txtDataInicial.Text = retornarValorConsulta(Of String)($"SELECT CONVERT(varchar, MIN(DT_CADASTRO),103) FROM TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = {Cd_Impressora} AND DT_CADASTRO >= '{dataBase.ToString("yyyyMMdd")}' AND X_TRANSMITIDA = 0", Nothing, False)
        txtDataFinal.Text = retornarValorConsulta(Of String)($"SELECT CONVERT(varchar, MAX(DT_CADASTRO),103) FROM TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = {Cd_Impressora} AND DT_CADASTRO >= '{dataBase.ToString("yyyyMMdd")}' AND X_TRANSMITIDA = 0", Nothing, False)
    End Sub

    Private Sub btnProcessar_Click(sender As Object, e As EventArgs) Handles btnProcessar.Click
        frm_Principal.dataInicialRZ = FormatarDataUniversal(txtDataInicial.Text)
        frm_Principal.dataFinalRZ = FormatarDataUniversal(txtDataFinal.Text)
        Me.Dispose()
        Me.Close()
    End Sub
End Class
