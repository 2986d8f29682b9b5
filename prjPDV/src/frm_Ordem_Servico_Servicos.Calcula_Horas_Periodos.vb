' Turns the hour fields of a service-order item into its quantity, then normalises and formats the
' item's numeric fields. Three calculators handle the hour meter, the morning span and the
' afternoon span, and each runs the same guards: it skips while btn_Editar is enabled, once its
' own X_Calculou flag is set, on blank or zero input, or when the values match the stored record,
' and it asks the user before writing txt_NrQuantidade. The morning and afternoon calculators
' share Hora_Total_Manha and Hora_Total_Tarde so each adds the other's hours, and both finish by
' calling ReCalcula_Horas_Manha_Tarde. Formata_Campos runs the hour-meter calculation before it
' formats fields and totals.
#Region "Imports"

Imports prj_PDV.Procedures

#End Region

Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

#Region "Variáveis"

#End Region

    ''' <summary>
    ''' Derives the item quantity from the difference between the final and initial hour-meter
    ''' readings, at most once per X_Calculou_Horimetro flag.
    ''' </summary>
    Private Sub Calcula_Horas_Horimetro()
        Dim Horimetro_Inicial As String, Horimetro_Final As String, Horas_Trabalhadas As String

        Try

            ' Nothing is calculated while btn_Editar is enabled, so the quantity only changes
            ' while that button is disabled.
            If btn_Editar.Enabled Then Exit Sub
            ' The flag is set below before any result is written, so a repeated call, such as the
            ' one from Formata_Campos, does not ask the user again.
            If X_Calculou_Horimetro Then Exit Sub

            If Trim(txt_Horimetro_Inicial.Text) = "" Then Exit Sub
            If Trim(txt_Horimetro_Final.Text) = "" Then Exit Sub

            ' The text is converted to a number for this comparison, so a formatted zero such as
            ' 0,00 also stops the method. Non-numeric text raises a conversion error here, which
            ' the Catch block reports.
            If ((txt_Horimetro_Inicial.Text = 0) Or (txt_Horimetro_Final.Text = 0)) Then Exit Sub

            If (IsNumeric(lbl_ID.Text)) Then
                Dim Ed_Horimetro_Inicial_Atual As String = ""
                If IsNumeric(TbOrdem_ServicoItens!NR_HORIMETRO_INICIAL.Value) Then Ed_Horimetro_Inicial_Atual = TbOrdem_ServicoItens!NR_HORIMETRO_INICIAL.Value

                Dim Ed_Horimetro_Final_Atual As String = ""
                If IsNumeric(TbOrdem_ServicoItens!NR_HORIMETRO_FINAL.Value) Then Ed_Horimetro_Final_Atual = TbOrdem_ServicoItens!NR_HORIMETRO_FINAL.Value

                ' For an item already saved, unchanged readings mean no new calculation. The
                ' comparison is textual, so the same number written in a different format counts
                ' as a change.
                If txt_Horimetro_Inicial.Text = Ed_Horimetro_Inicial_Atual And txt_Horimetro_Final.Text = Ed_Horimetro_Final_Atual Then Exit Sub
            End If

            ' vbDefaultButton2 makes No the default answer, so pressing Enter leaves the quantity
            ' alone.
            If MsgBox("Calcular Valor Total de Acordo com Horimetro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            X_Calculou_Horimetro = True

            st_Status.Text = "Aguarde... Calculando Horas."
            ' DoEvents lets the status bar repaint before the calculation runs.
            Application.DoEvents()

            Horimetro_Inicial = txt_Horimetro_Inicial.Text
            Horimetro_Final = txt_Horimetro_Final.Text

            If Not IsNumeric(Horimetro_Inicial) Then Horimetro_Inicial = 0
            If Not IsNumeric(Horimetro_Final) Then Horimetro_Final = 0

            'primeiro tiro as horas inteiras
            Horas_Trabalhadas = CDbl(Horimetro_Final) - CDbl(Horimetro_Inicial)

            ' When Nr_Tipo_Horimetro is 0 the difference is rescaled into hours plus minutes. Any
            ' other value uses the raw difference.
            If Nr_Tipo_Horimetro = 0 Then
                'aqui eu pego as milesimas de hora inteira
                If Not IsNumeric(Horas_Trabalhadas) Then Horas_Trabalhadas = 0

                'balço as horas para minutos
                Horas_Trabalhadas = Format(CDbl(Horas_Trabalhadas) * 100, "Standard")

                If CDbl(Horas_Trabalhadas) > 0 Then
                    'converto as horas para milesimos de horas
                    Horas_Trabalhadas = Format(CDbl(Horas_Trabalhadas) / 60, "Standard")

                    ' The split assumes the current culture writes a comma as the decimal
                    ' separator. Format "Standard" always writes two decimals, so Horas(1) is
                    ' present.
                    Dim Horas() As String = Split(Horas_Trabalhadas, ",")

                    ' Worked example: a difference of 1.5 becomes 150,00, then 2,50. That splits
                    ' into 2 and 50, and 0,50 * 60 = 30 minutes gives 2 + 0,30 = 2.3.
                    Horas_Trabalhadas = CDbl(Horas(0)) + CDbl("0," & Horas(1)) * 60 / 100
                    txt_NrQuantidade.Text = Horas_Trabalhadas
                End If

            Else
                ' Worked example: readings of 1242 and 1250,5 give 8,5, which becomes the quantity
                ' as is. A zero or negative difference leaves the quantity untouched.
                If Not IsNumeric(Horas_Trabalhadas) Then Horas_Trabalhadas = 0
                If CDbl(Horas_Trabalhadas) > 0 Then txt_NrQuantidade.Text = Horas_Trabalhadas
            End If

        Catch ex As Exception
            ' Errors are passed to Trata_Erros with this method's name appended, so any conversion
            ' failure above ends the calculation without changing more fields.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Converts the morning start and end times into decimal hours, and adds the afternoon hours
    ''' when those exist.
    ''' </summary>
    Private Sub Calcula_Horas_Periodo_Manha()

        Dim Hora_Inicio As String, Hora_Fim As String, DurationMinutes As String
        Dim Ed_Hora_Inicio_Manha_Atual As String, Ed_Hora_Fim_Manha_Atual As String

        Try

            If btn_Editar.Enabled Then Exit Sub
            ' Each period keeps its own flag, so answering the morning prompt does not stop the
            ' afternoon prompt.
            If X_Calculou_Horas_Periodo_Manha Then Exit Sub

            If Trim(txt_Hora_Inicio_Manha.Text) = "" Then Exit Sub
            If Trim(txt_Hora_Fim_Manha.Text) = "" Then Exit Sub

            ' The check compares exact text, so only the literal 00:00:00 counts as an empty time
            ' here.
            If ((txt_Hora_Inicio_Manha.Text = "00:00:00") Or (txt_Hora_Fim_Manha.Text = "00:00:00")) Then Exit Sub

            If (IsNumeric(lbl_ID.Text)) Then
                Ed_Hora_Inicio_Manha_Atual = ""
                ' Record values that are not valid dates leave the comparison strings empty, so
                ' any typed time counts as changed.
                If IsDate(TbOrdem_ServicoItens!HR_INICIO_MANHA.Value) Then Ed_Hora_Inicio_Manha_Atual = TbOrdem_ServicoItens!HR_INICIO_MANHA.Value

                Ed_Hora_Fim_Manha_Atual = ""
                If IsDate(TbOrdem_ServicoItens!HR_FIM_MANHA.Value) Then Ed_Hora_Fim_Manha_Atual = TbOrdem_ServicoItens!HR_FIM_MANHA.Value

                If txt_Hora_Inicio_Manha.Text = Ed_Hora_Inicio_Manha_Atual And txt_Hora_Fim_Manha.Text = Ed_Hora_Fim_Manha_Atual Then Exit Sub
            End If

            If MsgBox("Calcular Valor Total de Acordo com as Horas da Manhã?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            X_Calculou_Horas_Periodo_Manha = True

            st_Status.Text = "Aguarde... Calculando Horas."
            Application.DoEvents()

            Hora_Inicio = txt_Hora_Inicio_Manha.Text
            Hora_Fim = txt_Hora_Fim_Manha.Text

            ' Worked example: 08:00 to 11:30 gives 210 minutes. An end time earlier than the start
            ' gives a negative count and no quantity update.
            DurationMinutes = DateDiff(DateInterval.Minute, CDate(Hora_Inicio), CDate(Hora_Fim))

            If Not IsNumeric(DurationMinutes) Then DurationMinutes = 0

            If CDbl(DurationMinutes) > 0 Then

                ' From here DurationMinutes holds hours, so 210 minutes becomes 3,5.
                DurationMinutes = CDbl(DurationMinutes) / 60

                Hora_Total_Manha = DurationMinutes

                ' Worked example: 3,5 morning hours plus 4 afternoon hours make a quantity of 7,5.
                ' Hora_Total_Tarde is only filled by the afternoon calculation.
                If CDbl(Hora_Total_Tarde) > 0 Then
                    txt_NrQuantidade.Text = CDbl(DurationMinutes) + CDbl(Hora_Total_Tarde)
                Else
                    txt_NrQuantidade.Text = DurationMinutes
                End If

            End If

            ' The recalculation also runs when the duration was not positive, but it is skipped by
            ' any of the earlier exits.
            Call ReCalcula_Horas_Manha_Tarde()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the morning calculation for the afternoon fields. It stores its result in
    ''' Hora_Total_Tarde and adds Hora_Total_Manha when that is positive.
    ''' </summary>
    Private Sub Calcula_Horas_Periodo_Tarde()
        Dim Hora_Inicio As String, Hora_Fim As String, DurationMinutes As String
        Dim Ed_Hora_Inicio_Tarde_Atual As String, Ed_Hora_Fim_Tarde_Atual As String

        Try

            If btn_Editar.Enabled Then Exit Sub
            If X_Calculou_Horas_Periodo_Tarde Then Exit Sub

            If Trim(txt_Hora_Inicio_Tarde.Text) = "" Then Exit Sub
            If Trim(txt_Hora_Fim_Tarde.Text) = "" Then Exit Sub

            If ((txt_Hora_Inicio_Tarde.Text = "00:00:00") Or (txt_Hora_Fim_Tarde.Text = "00:00:00")) Then Exit Sub

            If (IsNumeric(lbl_ID.Text)) Then
                Ed_Hora_Inicio_Tarde_Atual = ""
                If IsDate(TbOrdem_ServicoItens!HR_INICIO_TARDE.Value) Then Ed_Hora_Inicio_Tarde_Atual = TbOrdem_ServicoItens!HR_INICIO_TARDE.Value

                Ed_Hora_Fim_Tarde_Atual = ""
                If IsDate(TbOrdem_ServicoItens!HR_FIM_TARDE.Value) Then Ed_Hora_Fim_Tarde_Atual = TbOrdem_ServicoItens!HR_FIM_TARDE.Value

                If txt_Hora_Inicio_Tarde.Text = Ed_Hora_Inicio_Tarde_Atual And txt_Hora_Fim_Tarde.Text = Ed_Hora_Fim_Tarde_Atual Then Exit Sub
            End If

            If MsgBox("Calcular Valor Total de Acordo com as Horas da Tarde?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            X_Calculou_Horas_Periodo_Tarde = True

            st_Status.Text = "Aguarde... Calculando Horas da Tarde."
            Application.DoEvents()

            Hora_Inicio = txt_Hora_Inicio_Tarde.Text
            Hora_Fim = txt_Hora_Fim_Tarde.Text

            DurationMinutes = DateDiff(DateInterval.Minute, CDate(Hora_Inicio), CDate(Hora_Fim))

            If Not IsNumeric(DurationMinutes) Then DurationMinutes = 0

            If CDbl(DurationMinutes) > 0 Then
                DurationMinutes = CDbl(DurationMinutes) / 60
                ' Storing the afternoon hours lets a later morning calculation add them to its own
                ' result.
                Hora_Total_Tarde = DurationMinutes

                If CDbl(Hora_Total_Manha) > 0 Then
                    txt_NrQuantidade.Text = CDbl(DurationMinutes) + CDbl(Hora_Total_Manha)
                Else
                    txt_NrQuantidade.Text = DurationMinutes
                End If

            End If

            ' The shared recalculation runs after the quantity is set, so it sees the combined
            ' hours.
            Call ReCalcula_Horas_Manha_Tarde()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the hour-based quantities, replaces missing numbers with defaults, applies the
    ''' configured decimal masks and rebuilds the line totals.
    ''' </summary>
    Private Sub Formata_Campos()

        Dim MascaraNumeroItens As String = String.Empty
        Dim MascaraComissao As String = String.Empty

        Try

            ' Both hour calculations run before any formatting, so a quantity they produce is
            ' formatted and priced in the same pass.
            Call Calcula_Horas()

            Call Calcula_Horas_Horimetro()

            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            'aqui eu formato o campo quantidade
            If Not IsNumeric(txt_VlUnitario.Text) Then txt_VlUnitario.Text = 0

            If Not IsNumeric(ed_VlTotal.Text) Then ed_VlTotal.Text = 0

            ' A missing quantity defaults to 1 rather than 0, so the totals below equal the unit
            ' price.
            If Not IsNumeric(txt_NrQuantidade.Text) Then txt_NrQuantidade.Text = 1

            If Not IsNumeric(txt_PrComissao.Text) Then txt_PrComissao.Text = 0

            If Not IsNumeric(txt_VlDesconto.Text) Then txt_VlDesconto.Text = 0

            If Not IsNumeric(txt_PrDesconto.Text) Then txt_PrDesconto.Text = 0

            If Not IsNumeric(txt_Horimetro_Inicial.Text) Then txt_Horimetro_Inicial.Text = 0

            If Not IsNumeric(txt_Horimetro_Final.Text) Then txt_Horimetro_Final.Text = 0

            If Not IsNumeric(ed_TotalQuantidade.Text) Then ed_TotalQuantidade.Text = 0

            If Not IsNumeric(ed_TotalVl_Produtos.Text) Then ed_TotalVl_Produtos.Text = 0

            If Not IsNumeric(txt_Vl_Unitario_Moeda.Text) Then txt_Vl_Unitario_Moeda.Text = 0

            If Not IsNumeric(ed_Vl_Total_Item_Moeda.Text) Then ed_Vl_Total_Item_Moeda.Text = 0

            If Not IsNumeric(txt_Vl_Unitario_Moeda.Text) Then txt_Vl_Unitario_Moeda.Text = 0

            If Not IsNumeric(ed_Vl_Total_Item_Moeda.Text) Then ed_Vl_Total_Item_Moeda.Text = 0

            ' Numero_Casas_Decimais_Quantidade selects a mask with that many decimals from 0 to 7.
            ' With 2, a quantity of 2,5 is shown with two decimals and group separators. Values
            ' outside 0 to 7 leave the text as typed.
            Select Case (Numero_Casas_Decimais_Quantidade)
                Case 0 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")
                Case 1 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#0.0")
                Case 2 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,##0.00")
                Case 3 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,###0.000")
                Case 4 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,####0.0000")
                Case 5 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#####0.00000")
                Case 6 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,######0.000000")
                Case 7 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#######0.0000000")
            End Select

            ' The same decimal count is applied to both unit prices. The chosen mask is kept in
            ' MascaraNumeroItens for the currency unit price below.
            Select Case (Numero_Casas_Decimais_Vl_Unitario)
                Case 0 : MascaraNumeroItens = "#0" : txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#0") : txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#0")
                Case 1 : MascaraNumeroItens = "#,#0.0" : txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#0.0") : txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,#0.0")
                Case 2 : MascaraNumeroItens = "#,##0.00" : txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,##0.00") : txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,##0.00")
                Case 3 : MascaraNumeroItens = "#,###0.000" : txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,###0.000") : txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,###0.000")
                Case 4 : MascaraNumeroItens = "#,####0.0000" : txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,####0.0000") : txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,####0.0000")
                Case 5 : MascaraNumeroItens = "#,#####0.00000" : txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#####0.00000") : txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,#####0.00000")
                Case 6 : MascaraNumeroItens = "#,######0.000000" : txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,######0.000000") : txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,######0.000000")
                Case 7 : MascaraNumeroItens = "#,#######0.0000000" : txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#######0.0000000") : txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,#######0.0000000")

            End Select

            txt_PrDesconto.Text = Format(txt_PrDesconto.Text, "Standard")
            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            ed_TotalQuantidade.Text = Format(ed_TotalQuantidade.Text, "Standard")
            ed_TotalVl_Produtos.Text = Format(ed_TotalVl_Produtos.Text, "Standard")
            txt_PrComissao.Text = Format(txt_PrComissao.Text, "Standard")
            txt_Horimetro_Final.Text = Format(txt_Horimetro_Final.Text, "Standard")
            txt_Horimetro_Inicial.Text = Format(txt_Horimetro_Inicial.Text, "Standard")
            txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), MascaraNumeroItens)
            ' Quantity and currency unit price go through Double to Decimal for
            ' MoedaCliente.CalcularValorTotalItem, and the result is shown with two decimals.
            ed_Vl_Total_Item_Moeda.Text = Format(CDbl(MoedaCliente.CalcularValorTotalItem(CDec(CDbl(txt_NrQuantidade.Text)), CDec(CDbl(txt_Vl_Unitario_Moeda.Text)))), "Standard")

            ' The local total is rebuilt from quantity × unit price only when none of the three
            ' start-time fields holds a valid time. Example: 2,5 × 40 gives 100,00.
            If Not (IsDate(txt_Hora_Inicio.Text) Or IsDate(txt_Hora_Inicio_Manha.Text) Or IsDate(txt_Hora_Inicio_Tarde.Text)) Then
                ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario.Text)
                ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")
            End If

            ' The currency total is set to quantity × currency unit price and formatted with two
            ' decimals.
            ed_Vl_Total_Item_Moeda.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_Vl_Unitario_Moeda.Text)
            ed_Vl_Total_Item_Moeda.Text = Format(ed_Vl_Total_Item_Moeda.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
