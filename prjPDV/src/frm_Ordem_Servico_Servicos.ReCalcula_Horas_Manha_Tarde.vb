' Recalculates the charged total of a service-order item from its worked times, and handles the
' form's foreign-currency unit price box and its delete button. ReCalcula_Horas_Manha_Tarde reads
' the overall, morning and afternoon start and end boxes and turns each span whose form flag is
' set into decimal hours. When the on-screen quantity differs from the one stored for the order
' item, it moves an end time so that span matches the quantity. The hours found, or the quantity
' when no hours are found, are multiplied by txt_VlUnitario into ed_VlTotal. The currency box's
' Validating handler fills txt_VlUnitario, which is the value that total reads.
Imports System.Data.SqlClient
Imports Pririro.TEF
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Entities
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.DateAndTime
Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' X_Qtde_Funcionarios holds the running hour total as text, staying "0" until some span yields
    ''' a positive result. Any error, such as a time box CDate cannot read or a blank quantity or
    ''' unit price, goes to Trata_Erros and leaves ed_VlTotal unchanged.
    ''' </summary>
    Private Sub ReCalcula_Horas_Manha_Tarde()
        Try
            Dim X_txt_Hora_Inicio As String
            Dim X_txt_HrFim As String
            Dim X_txt_Hora_Inicio_Manha As String
            Dim X_txt_Hora_Fim_Manha As String
            Dim X_txt_Hora_Inicio_Tarde As String
            Dim X_txt_Hora_Fim_Tarde As String
            Dim X_Qtde_Funcionarios As String = "0"
            Dim Z_Qtde_Funcionarios As String = "0"
            Dim X_Data_Soma_Manha As String = ""
            Dim X_Data_Soma_Manha_2 As String = ""
            Dim X_Data_Soma_Tarde As String = ""

            X_txt_Hora_Inicio = txt_Hora_Inicio.Text
            X_txt_HrFim = txt_HrFim.Text
            X_txt_Hora_Inicio_Manha = txt_Hora_Inicio_Manha.Text
            X_txt_Hora_Fim_Manha = txt_Hora_Fim_Manha.Text
            X_txt_Hora_Inicio_Tarde = txt_Hora_Inicio_Tarde.Text
            X_txt_Hora_Fim_Tarde = txt_Hora_Fim_Tarde.Text

            ' Blank boxes become midnight so CDate below never receives an empty string. A pair of
            ' blank boxes then gives a zero span, which adds no hours.
            If Trim(X_txt_Hora_Inicio) = "" Then
                X_txt_Hora_Inicio = "00:00:00"
            End If
            If Trim(X_txt_HrFim) = "" Then
                X_txt_HrFim = "00:00:00"
            End If

            If Trim(X_txt_Hora_Inicio_Manha) = "" Then
                X_txt_Hora_Inicio_Manha = "00:00:00"
            End If
            If Trim(X_txt_Hora_Fim_Manha) = "" Then
                X_txt_Hora_Fim_Manha = "00:00:00"
            End If
            If Trim(X_txt_Hora_Inicio_Tarde) = "" Then
                X_txt_Hora_Inicio_Tarde = "00:00:00"
            End If

            If Trim(X_txt_Hora_Fim_Tarde) = "" Then
                X_txt_Hora_Fim_Tarde = "00:00:00"
            End If

            ' The stored quantity is read only when both the order and item codes are numeric,
            ' because both are placed into the filter text. Otherwise it stays "0".
            If IsNumeric(ed_Item.Text) AndAlso IsNumeric(ed_Pedido.Text) Then
                Z_Qtde_Funcionarios = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "NR_QUANTIDADE", "TBL_ORDEM_SERVICO_SERVICOS", "CD_ORDEM = " & ed_Pedido.Text & " AND CD_ITEM = " & ed_Item.Text, "", "", False)
            End If

            ' A non-numeric lookup result is reset to "0" so the CDbl comparison further down
            ' cannot fail on it.
            If Not IsNumeric(Z_Qtde_Funcionarios) Then
                Z_Qtde_Funcionarios = "0"
            End If

            ' For the whole span, 08:00 to 10:30 is 150 minutes, or 2.5 hours. An end at or before
            ' the start gives zero or negative minutes, which is ignored, so the total stays "0".
            If X_Calculou_Horas Then
                'Calcula Horas
                Dim X_Minutos_Trabalhados As String
                X_Minutos_Trabalhados = DateDiff(DateInterval.Minute, CDate(X_txt_Hora_Inicio), CDate(X_txt_HrFim), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                If Not IsNumeric(X_Minutos_Trabalhados) Then
                    X_Minutos_Trabalhados = 0
                End If
                If X_Minutos_Trabalhados > 0 Then
                    X_Minutos_Trabalhados = X_Minutos_Trabalhados / 60
                    X_Qtde_Funcionarios = X_Minutos_Trabalhados
                End If
            End If

            ' Morning hours are added to any whole-span hours rather than replacing them. For
            ' example, 08:00 to 12:00 gives 4, which also goes into Hora_Total_Manha.
            If X_Calculou_Horas_Periodo_Manha Then
                'Calcula Horas Manhã
                Dim X_Minutos_Trabalhados As String
                X_Minutos_Trabalhados = DateDiff(DateInterval.Minute, CDate(X_txt_Hora_Inicio_Manha), CDate(X_txt_Hora_Fim_Manha), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                If Not IsNumeric(X_Minutos_Trabalhados) Then
                    X_Minutos_Trabalhados = 0
                End If
                If X_Minutos_Trabalhados > 0 Then
                    X_Minutos_Trabalhados = X_Minutos_Trabalhados / 60
                    Hora_Total_Manha = X_Minutos_Trabalhados
                    If X_Qtde_Funcionarios > 0 Then
                        X_Qtde_Funcionarios = CDbl(X_Minutos_Trabalhados) + CDbl(X_Qtde_Funcionarios)
                    Else
                        X_Qtde_Funcionarios = X_Minutos_Trabalhados
                    End If
                End If
            End If

            ' Afternoon hours add the same way. With a morning of 4 and an afternoon of 13:00 to
            ' 17:30 (4.5), the total becomes 8.5.
            If X_Calculou_Horas_Periodo_Tarde Then
                'Calcula Horas Tarde
                Dim X_Minutos_Trabalhados As String
                X_Minutos_Trabalhados = DateDiff(DateInterval.Minute, CDate(X_txt_Hora_Inicio_Tarde), CDate(X_txt_Hora_Fim_Tarde), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                If Not IsNumeric(X_Minutos_Trabalhados) Then
                    X_Minutos_Trabalhados = 0
                End If
                If X_Minutos_Trabalhados > 0 Then
                    X_Minutos_Trabalhados = X_Minutos_Trabalhados / 60
                    Hora_Total_Tarde = X_Minutos_Trabalhados
                    If X_Qtde_Funcionarios > 0 Then
                        X_Qtde_Funcionarios = CDbl(X_Minutos_Trabalhados) + CDbl(X_Qtde_Funcionarios)
                    Else
                        X_Qtde_Funcionarios = X_Minutos_Trabalhados
                    End If
                End If
            End If


            ' A quantity on screen that differs from the stored one makes a time span follow the
            ' quantity. The overall span is used when its start and end differ. Otherwise the
            ' morning span is used if the afternoon starts at midnight, and the afternoon span if
            ' not.
            If CDbl(Z_Qtde_Funcionarios) <> CDbl(txt_NrQuantidade.Text) Then
                If CDate(X_txt_Hora_Inicio) <> CDate(X_txt_HrFim) Then
                    ' The quantity times 60 is the number of minutes added to the start, so
                    ' quantity 3 from 08:00 gives an end of 11:00. Only the local copy of the end
                    ' time changes; the text box is not written here.
                    Hora_Total_Manha = (CDbl(txt_NrQuantidade.Text) * 60)
                    X_Data_Soma_Manha = DateAdd(DateInterval.Minute, CDbl(Hora_Total_Manha), CDate(X_txt_Hora_Inicio))
                    If CDate(X_txt_HrFim) <> CDate(X_Data_Soma_Manha) Then
                        X_txt_HrFim = CDate(X_Data_Soma_Manha)
                    End If
                    ' With the overall flag set, the new span replaces the hours instead of adding
                    ' to them, so morning and afternoon hours counted above are dropped (3 in the
                    ' example).
                    If X_Calculou_Horas Then
                        Dim X_Minutos_Trabalhados As String
                        X_Minutos_Trabalhados = DateDiff(DateInterval.Minute, CDate(X_txt_Hora_Inicio), CDate(X_txt_HrFim), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                        If Not IsNumeric(X_Minutos_Trabalhados) Then
                            X_Minutos_Trabalhados = 0
                        End If
                        If X_Minutos_Trabalhados > 0 Then
                            X_Minutos_Trabalhados = X_Minutos_Trabalhados / 60
                            X_Qtde_Funcionarios = X_Minutos_Trabalhados
                        End If
                    End If

                Else
                    ' A midnight afternoon start, which includes a blank box, is treated as having
                    ' no afternoon period, so the morning end is the one moved.
                    If CDate(X_txt_Hora_Inicio_Tarde) = CDate("00:00:00") Then
                        If CDate(X_txt_Hora_Inicio_Manha) <> CDate(X_txt_Hora_Fim_Manha) Then
                            Hora_Total_Manha = (CDbl(txt_NrQuantidade.Text) * 60)
                            X_Data_Soma_Manha_2 = DateAdd(DateInterval.Minute, CDbl(Hora_Total_Manha), CDate(X_txt_Hora_Inicio_Manha))
                            If CDate(X_txt_Hora_Fim_Manha) <> CDate(X_Data_Soma_Manha_2) Then
                                X_txt_Hora_Fim_Manha = CDate(X_Data_Soma_Manha_2)
                            End If
                            ' This branch checks X_Calculou_Horas or the morning flag before it
                            ' replaces the hours.
                            If X_Calculou_Horas OrElse X_Calculou_Horas_Periodo_Manha Then
                                Dim X_Minutos_Trabalhados As String
                                X_Minutos_Trabalhados = DateDiff(DateInterval.Minute, CDate(X_txt_Hora_Inicio_Manha), CDate(X_txt_Hora_Fim_Manha), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                                If Not IsNumeric(X_Minutos_Trabalhados) Then
                                    X_Minutos_Trabalhados = 0
                                End If
                                If X_Minutos_Trabalhados > 0 Then
                                    X_Minutos_Trabalhados = X_Minutos_Trabalhados / 60
                                    X_Qtde_Funcionarios = X_Minutos_Trabalhados
                                End If
                            End If
                        End If
                    Else
                        ' The afternoon end becomes its start plus the quantity times 60 minutes.
                        ' If either flag is set, the hours become that span alone.
                        If CDate(X_txt_Hora_Inicio_Tarde) <> CDate(X_txt_Hora_Fim_Tarde) Then
                            Hora_Total_Tarde = (CDbl(txt_NrQuantidade.Text) * 60)
                            X_Data_Soma_Tarde = DateAdd(DateInterval.Minute, CDbl(Hora_Total_Tarde), CDate(X_txt_Hora_Inicio_Tarde))
                            If CDate(X_txt_Hora_Fim_Tarde) <> CDate(X_Data_Soma_Tarde) Then
                                X_txt_Hora_Fim_Tarde = CDate(X_Data_Soma_Tarde)
                            End If
                            If X_Calculou_Horas OrElse X_Calculou_Horas_Periodo_Tarde Then
                                Dim X_Minutos_Trabalhados As String
                                X_Minutos_Trabalhados = DateDiff(DateInterval.Minute, CDate(X_txt_Hora_Inicio_Tarde), CDate(X_txt_Hora_Fim_Tarde), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                                If Not IsNumeric(X_Minutos_Trabalhados) Then
                                    X_Minutos_Trabalhados = 0
                                End If
                                If X_Minutos_Trabalhados > 0 Then
                                    X_Minutos_Trabalhados = X_Minutos_Trabalhados / 60
                                    X_Qtde_Funcionarios = X_Minutos_Trabalhados
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Any positive hour total takes precedence over the quantity: 2.5 hours at a unit
            ' price of 40 gives 100. With no positive hours, the quantity itself is multiplied.
            If X_Qtde_Funcionarios > 0 Then
                ed_VlTotal.Text = X_Qtde_Funcionarios * CDbl(txt_VlUnitario.Text)
            Else
                ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario.Text)
            End If

            ' The "Standard" format gives two decimals with group separators for the current
            ' culture. For example, 1234.5 becomes 1,234.50 under an English culture.
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the help text through ComFocus when the box is entered; SemFocus is called on
    ''' LostFocus.
    ''' </summary>
    Private Sub txt_Vl_Unitario_Moeda_GotFocus(sender As Object, e As EventArgs) Handles txt_Vl_Unitario_Moeda.GotFocus
        Call ComFocus(txt_Vl_Unitario_Moeda, "Valor Unitário em Moeda.", 0)
    End Sub

    Private Sub txt_Vl_Unitario_Moeda_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Vl_Unitario_Moeda.KeyPress
        ' Each typed character and the box's current text are passed to Funcoes.NumerosD, and the
        ' character code it returns replaces the key, so that function decides what the box
        ' accepts. ActiveControl is this box while it has focus.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_Vl_Unitario_Moeda_LostFocus(sender As Object, e As EventArgs) Handles txt_Vl_Unitario_Moeda.LostFocus
        Call SemFocus(txt_Vl_Unitario_Moeda, 1)
    End Sub

    Private Sub txt_Vl_Unitario_Moeda_Validating(sender As Object, e As CancelEventArgs) Handles txt_Vl_Unitario_Moeda.Validating
        Try
            ' Text equal to Variaveis.txt_DescCampo is neither converted nor formatted.
            If txt_Vl_Unitario_Moeda.Text = Variaveis.txt_DescCampo Then Exit Sub

            ' Only a positive number is converted through MoedaCliente.CalcularValorUnitarioItem
            ' into txt_VlUnitario, and that also clears the error shown on this box. Zero,
            ' negative or non-numeric text leaves txt_VlUnitario as it was.
            If IsNumeric(txt_Vl_Unitario_Moeda.Text) Then
                If txt_Vl_Unitario_Moeda.Text > 0 Then
                    txt_VlUnitario.Text = MoedaCliente.CalcularValorUnitarioItem(CDbl(txt_Vl_Unitario_Moeda.Text))
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vl_Unitario_Moeda, "")
                End If
            End If

            ' Formata_Campos runs whether or not a conversion happened.
            Call Formata_Campos()

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            ' Sends the key whose name Busca_Descricao_Tecla returns for Variaveis.Cd_Excluir,
            ' wrapped in braces as SendKeys expects for named keys. The click is therefore handled
            ' by whatever code responds to that key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Excluir) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
