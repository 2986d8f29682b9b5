' Holds the form's routines that add fixed sentences to the invoice observation in txt_OBS: the
' client code and name, interstate ICMS and FCP totals, approximate taxes, and the Simples
' Nacional ICMS credit. Each routine writes the whole text box to DS_OBS of the
' TBL_NOTAS_FATURAMENTO row whose CD_LANCAMENTO is lbl_Cod.Text. Each routine first looks for its
' own marker phrase in txt_OBS and returns if it is there, so calling it again does not repeat the
' sentence. The same file handles form closing, keyboard shortcuts bound to the Cd_ key codes, and
' the New button. Every routine sends its errors, with the method name, to Trata_Erros.
Imports ADODB
Imports System.Reflection

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends "Cliente: &lt;code&gt; - &lt;fantasy name&gt;" from the current TbNotaFaturamento
    ''' record, then saves the observation.
    ''' </summary>
    Private Sub Observacao_Nome_Cliente()

        Try

            ' Reading Fields on an empty recordset or one past its end would raise, so the routine
            ' stops first.
            If TbNotaFaturamento.RecordCount <= 0 OrElse TbNotaFaturamento.EOF Then Exit Sub

            ' The marker holds the code and " - ". For client 15, the text "Cliente: 15 - " blocks
            ' a repeat, but a note naming a different client does not.
            If txt_OBS.Text.IndexOf("Cliente: " & TbNotaFaturamento.Fields("CD_CLIENTE").Value & " - ") >= 0 Then Exit Sub

            If TbNotaFaturamento.RecordCount > 0 Then

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Observação Simples Nacional."
                Application.DoEvents()

                ' An empty note gets the sentence alone. Otherwise a space separates it from the
                ' existing text.
                If Trim(txt_OBS.Text) = "" Then
                    txt_OBS.Text = "Cliente: " & TbNotaFaturamento.Fields("CD_CLIENTE").Value & " - " & TbNotaFaturamento.Fields("DS_FANTASIA_CLIENTE").Value
                Else
                    txt_OBS.Text = txt_OBS.Text & " Cliente: " & TbNotaFaturamento.Fields("CD_CLIENTE").Value & " - " & TbNotaFaturamento.Fields("DS_FANTASIA_CLIENTE").Value
                End If

                ' Quotes are doubled so the text stays inside the SQL literal. DS_OBS is replaced
                ' by the whole text box, so any manual edits in txt_OBS are saved along with the
                ' new sentence.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = '" & Replace(txt_OBS.Text, "'", "''") & "' WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                ' GravarMD5 follows each DS_OBS update in this file with the same table and row
                ' condition.
                GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

            End If

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Appends the interstate ICMS totals for the destination and sender states, and the
    ''' destination FCP amount. This happens only while Gera_Grupo_Difal_NFe is True.
    ''' </summary>
    Private Sub Observacao_DIFAL()

        Try

            If txt_OBS.Text.IndexOf("Valor total do ICMS Interestadual para a UF de destino") >= 0 Then Exit Sub

            Call Get_Classificacao_Entidade(txt_Cliente.Text)

            Dim vFCPUFDest As Decimal = 0

            If Gera_Grupo_Difal_NFe = True Then

                Dim nr_total_fcp_uf_dest As String
                nr_total_fcp_uf_dest = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "vFCPUFDest", "SEL_NFE_FATURAMENTO_TOTAIS_PRODUTOS", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)
                ' An empty lookup gives 0. Otherwise the text goes through Double into Decimal,
                ' and text that is not numeric raises into the Catch.
                vFCPUFDest = CDec(If(String.IsNullOrEmpty(nr_total_fcp_uf_dest), 0, CDbl(nr_total_fcp_uf_dest)))

                ' Format "0.00" has no thousands separator, so replacing the comma only forces a
                ' dot decimal: 1234.5 becomes "1234.50" in any locale. The sender total goes on a
                ' new line and appears only when the destination total is positive.
                If CDbl(TbNotaFaturamento.Fields("VL_ICMS_TOTAL_UF_DEST").Value) > 0 Then
                    txt_OBS.Text = Trim(txt_OBS.Text) & " Valor total do ICMS Interestadual para a UF de destino: " & Replace(Format(CDbl(TbNotaFaturamento.Fields("VL_ICMS_TOTAL_UF_DEST").Value), "0.00"), ",", ".") & vbNewLine & "Valor total do ICMS Interestadual para a UF do remetente: " & Replace(Format(CDbl(TbNotaFaturamento.Fields("VL_ICMS_TOTAL_UF_REMET").Value), "0.00"), ",", ".")
                End If

                If vFCPUFDest > 0 Then
                    txt_OBS.Text = Trim(txt_OBS.Text) & " Valor do ICMS relativo Fundo Combate Pobreza (FCP) da UF destino: " & Replace(Format(CDbl(vFCPUFDest), "0.00"), ",", ".")
                End If

                ' The update runs even when neither amount was positive. In that case the only
                ' change saved is the trimming.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = '" & Replace(Trim(txt_OBS.Text), "'", "''") & "' WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

            End If

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Builds an approximate-tax sentence from the tax totals stored on the invoice row, appends
    ''' it, saves it and calls Localizar.
    ''' </summary>
    Private Sub Observacao_Lei_Transparencia_Totalizada()

        Try

            Dim ClassEntidade As String = ""
            Dim TipoClasEntidade As String = ""

            Dim Cd_Cliente As Long

            ' A client field that is not a whole number leaves TipoClasEntidade empty, so the
            ' classification check below is skipped.
            If Long.TryParse(Trim(txt_Cliente.Text), Cd_Cliente) Then
                TipoClasEntidade = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CLASSIFICACAO", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cd_Cliente.ToString(System.Globalization.CultureInfo.InvariantCulture), "", "", False)
            End If

            If Trim(TipoClasEntidade) <> "" Then

                ClassEntidade = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_TIPO_CLASSFICACAO", "TBL_ENTIDADES_CLASSIFICACAO", "CD_CLASSIFICACAO = " & TipoClasEntidade, "", "", False)

            End If

            ' Only the classification type "0" stops the routine. An empty lookup lets it
            ' continue.
            If Trim(ClassEntidade) <> "" Then
                If ClassEntidade = "0" Then Exit Sub
            End If

            Dim Obs_Lei_Transparencia As String = ""

            ' The two markers match the two formats built below, so a note in either format blocks
            ' another.
            If txt_OBS.Text.IndexOf("Valor Aproximado dos Tributos R$") >= 0 Or txt_OBS.Text.IndexOf("Trib Aprox R$") >= 0 Then Exit Sub

            ' Only method 1 builds the sentence in this routine.
            If Nr_Metodo_Gerar_Obs_Lei_Transparencia <> 1 Then Exit Sub

            Dim SQL As String = ""

            Dim TbTributos As New Recordset
            Try
            With TbTributos
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                SQL = " SELECT DBO.TBL_NOTAS_FATURAMENTO.VL_TRIBUTOS_NF, DBO.TBL_NOTAS_FATURAMENTO.NR_ALIQUOTA_TRIBUTOS_NF, " & _
                    " DBO.TBL_NOTAS_FATURAMENTO.VL_TRIBUTOS_NF_FEDERAL, DBO.TBL_NOTAS_FATURAMENTO.NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL, " & _
                    " DBO.TBL_NOTAS_FATURAMENTO.VL_TRIBUTOS_NF_ESTADUAL, DBO.TBL_NOTAS_FATURAMENTO.NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL, " & _
                    " DBO.TBL_NOTAS_FATURAMENTO.VL_TRIBUTOS_NF_MUNICIPAL, DBO.TBL_NOTAS_FATURAMENTO.NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL " & _
                    " FROM DBO.TBL_NOTAS_FATURAMENTO WHERE DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = " & lbl_Cod.Text

' Open is retried for as long as Get_DeadLock returns True for the error.
Loop_Manager:
                Try
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Catch EX As Exception
                    If Get_DeadLock(MethodBase.GetCurrentMethod().Name, Me.Name, EX.Message) Then GoTo Loop_Manager
                End Try

                SQL = ""

                If .RecordCount > 0 Then

                    ' 1 gives a federal, state and municipal breakdown, and 2 gives one total with
                    ' its rate. Any other value leaves the sentence empty, so nothing is written.
                    Select Case Nr_Padrao_Lei_Transparencia

                        Case 1

                            ' Example: federal 10.5, state 0 and municipal 2 give "Trib Aprox R$
                            ' 10.50 Federal e R$ 2.00 Municipal Fonte: IBPT". When all three are
                            ' zero, no sentence is built.
                            If (CDbl(.Fields("VL_TRIBUTOS_NF_FEDERAL").Value) > 0 Or _
                                CDbl(.Fields("VL_TRIBUTOS_NF_ESTADUAL").Value) > 0 Or _
                                CDbl(.Fields("VL_TRIBUTOS_NF_MUNICIPAL").Value) > 0) Then

                                Obs_Lei_Transparencia = "Trib Aprox R$ "

                                If CDbl(.Fields("VL_TRIBUTOS_NF_FEDERAL").Value) > 0 Then
                                    Obs_Lei_Transparencia = Obs_Lei_Transparencia & _
                                        Replace(Format(CDbl(.Fields("VL_TRIBUTOS_NF_FEDERAL").Value), "0.00"), ",", ".") & " Federal"
                                End If

                                If CDbl(.Fields("VL_TRIBUTOS_NF_ESTADUAL").Value) > 0 Then

                                    ' " e R$ " is added only when an earlier part is already
                                    ' present, so the first amount never starts with a joiner.
                                    If Obs_Lei_Transparencia.IndexOf("Federal") >= 0 Then
                                        Obs_Lei_Transparencia = Obs_Lei_Transparencia & " e R$ "
                                    End If

                                    Obs_Lei_Transparencia = Obs_Lei_Transparencia & _
                                        Replace(Format(CDbl(.Fields("VL_TRIBUTOS_NF_ESTADUAL").Value), "0.00"), ",", ".") & " Estadual"
                                End If

                                If CDbl(.Fields("VL_TRIBUTOS_NF_MUNICIPAL").Value) > 0 Then

                                    If Obs_Lei_Transparencia.IndexOf("Federal") >= 0 Or Obs_Lei_Transparencia.IndexOf("Estadual") >= 0 Then
                                        Obs_Lei_Transparencia = Obs_Lei_Transparencia & " e R$ "
                                    End If

                                    Obs_Lei_Transparencia = Obs_Lei_Transparencia & _
                                        Replace(Format(CDbl(.Fields("VL_TRIBUTOS_NF_MUNICIPAL").Value), "0.00"), ",", ".") & " Municipal"
                                End If

                                Obs_Lei_Transparencia = Obs_Lei_Transparencia & " Fonte: IBPT"

                            End If


                        Case 2

                            ' Example: 45.3 and 12.5 give "Valor Aproximado dos Tributos R$ 45.30
                            ' (12.50%) Fonte: Propria". Unlike case 1, this sentence is built even
                            ' when the amounts are zero.
                            Obs_Lei_Transparencia = "Valor Aproximado dos Tributos R$ " & Replace(Format(CDbl(.Fields("VL_TRIBUTOS_NF").Value), "0.00"), ",", ".") & " (" & Replace(Format(CDbl(.Fields("NR_ALIQUOTA_TRIBUTOS_NF").Value), "0.00"), ",", ".") & "%) Fonte: Propria"

                    End Select

                End If

            End With
            Finally
                ' Finally closes the recordset whether the block ended normally or raised. State 1
                ' is adStateOpen.
                If TbTributos.State = 1 Then TbTributos.Close()
                TbTributos = Nothing
            End Try

            If Trim(Obs_Lei_Transparencia) <> "" Then

                ' An existing note is joined to the new sentence with ". ".
                If Trim(txt_OBS.Text) = "" Then
                    txt_OBS.Text = Obs_Lei_Transparencia
                Else
                    txt_OBS.Text = txt_OBS.Text & ". " & Obs_Lei_Transparencia
                End If

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Observação Lei Transparência."
                Application.DoEvents()

                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = '" & Replace(txt_OBS.Text, "'", "''") & "' WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

                ' The same Codigo_Pesquisado-then-Localizar pair appears in
                ' Observacao_Simples_Nacional after its save.
                Codigo_Pesquisado = lbl_Cod.Text

                Call Localizar()

            End If

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the Simples Nacional ICMS credit sentence, where credit = base × rate / 100. It runs
    ''' only when Nr_Tributacao is 3, the product value is positive and Pr_Credito_Simples_Nacional
    ''' is positive. The apportionment procedure and GravarMD5 run whenever the base is positive,
    ''' but DS_OBS is updated here only when X_Faturar is True.
    ''' </summary>
    Private Sub Observacao_Simples_Nacional(ByVal X_Faturar As Boolean)

        Try

            If txt_OBS.Text.IndexOf("EMPRESA OPTANTE PELO SIMPLES NACIONAL PERMITE O APROVEITAMENTO DO CRÉDITO DE ICMS NO VALOR DE R$") >= 0 Then Exit Sub

            If (Nr_Tributacao = 3) Then

                ' If ed_VlProdutos holds text that is not numeric, CDbl raises and the Catch
                ' handles it.
                If CDbl(ed_VlProdutos.Text) > 0 Then

                    If Pr_Credito_Simples_Nacional > 0 Then

                        frm_Principal.st_Status.Text = "Aguarde... Buscando Método Base de Cálculo Simples Nacional."
                        Application.DoEvents()

                        Dim Nr_Metodo_BCalculo_Simples_Nacional As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_BASE_CREDITO_SIMPLES_NACIONAL", "TBL_IMPOSTOS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)

                        ' A method that is not numeric becomes "0". That value picks the base and
                        ' is also passed to the procedure below.
                        If Not IsNumeric(Nr_Metodo_BCalculo_Simples_Nacional) Then Nr_Metodo_BCalculo_Simples_Nacional = "0"

                        Dim Valor_Base_Calculo_CX As String = ""

                        ' Method "0" uses the invoice total from ed_VlTotalNF. Any other method
                        ' sums VL_TOTAL of the items with tax situation 101, 201 or 900.
                        If Nr_Metodo_BCalculo_Simples_Nacional = "0" Then
                            Valor_Base_Calculo_CX = ed_VlTotalNF.Text
                        Else

                            frm_Principal.st_Status.Text = "Aguarde... Buscando Base de Cálculo Simples Nacional."
                            Application.DoEvents()

                            Valor_Base_Calculo_CX = Sum_Campo_Tabela("VL_TOTAL", "TBL_NOTAS_FATURAMENTO_ITENS", "(DS_SITTRIBUTARIA = '101' OR DS_SITTRIBUTARIA = '201' OR DS_SITTRIBUTARIA = '900') AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

                        End If

                        ' An empty or non-numeric sum becomes "0", so the credit sentence is
                        ' skipped.
                        If Not IsNumeric(Valor_Base_Calculo_CX) Then Valor_Base_Calculo_CX = "0"

                        If CDbl(Valor_Base_Calculo_CX) > 0 Then

                            If Trim(txt_OBS.Text) = "" Then
                                ' Example: base 1000 and rate 2.5 give 1000 × 0.025 = 25, shown
                                ' with the Standard format (two decimals, culture separators). The
                                ' rate is shown as stored.
                                txt_OBS.Text = "EMPRESA OPTANTE PELO SIMPLES NACIONAL PERMITE O APROVEITAMENTO DO CRÉDITO DE ICMS NO VALOR DE R$ " & Format(CDbl(Valor_Base_Calculo_CX) * (CDbl(Pr_Credito_Simples_Nacional) / 100), "Standard") & "; CORRESPONDENTE À ALÍQUOTA DE " & Pr_Credito_Simples_Nacional & "%, NOS TERMOS DO ART. 23 DA LC 123/2006"
                            Else
                                txt_OBS.Text = txt_OBS.Text & " EMPRESA OPTANTE PELO SIMPLES NACIONAL PERMITE O APROVEITAMENTO DO CRÉDITO DE ICMS NO VALOR DE R$ " & Format(CDbl(Valor_Base_Calculo_CX) * (CDbl(Pr_Credito_Simples_Nacional) / 100), "Standard") & "; CORRESPONDENTE À ALÍQUOTA DE " & Pr_Credito_Simples_Nacional & "%, NOS TERMOS DO ART. 23 DA LC 123/2006"
                            End If

                            ' When X_Faturar is False, the sentence stays only in txt_OBS and
                            ' DS_OBS is not written here.
                            If X_Faturar = True Then

                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Observação Simples Nacional."
                                Application.DoEvents()

                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = '" & Replace(txt_OBS.Text, "'", "''") & "' WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                                Codigo_Pesquisado = lbl_Cod.Text

                                Call Localizar()

                            End If

                            ' Passes the code, method, rate, base and credit. Each number is
                            ' formatted Standard, read back with CDbl, and has its commas
                            ' replaced, which rounds it to two decimals with a dot decimal. For
                            ' example, 1234.567 is sent as 1234.57 under either a dot or comma
                            ' culture.
                            ConexaoBd.CnBanco.Execute("SP_RATEIO_CREDITO_ICMS_SIMPLES_NACIONAL_NOTAS_FATURAMENTOS " & lbl_Cod.Text & ", " & Nr_Metodo_BCalculo_Simples_Nacional & ", " & Replace(CDbl(Format(CDbl(Pr_Credito_Simples_Nacional), "Standard")), ",", ".") & ", " & Replace(CDbl(Format(CDbl(Valor_Base_Calculo_CX), "Standard")), ",", ".") & ", " & Replace(CDbl(Format(CDbl(Valor_Base_Calculo_CX) * (CDbl(Pr_Credito_Simples_Nacional) / 100), "Standard")), ",", "."))

                            ' This runs whether or not X_Faturar caused the DS_OBS update above.
                            GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

                        End If

                    End If
                End If
            End If

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' On closing, open recordsets are closed and released, shared totals are zeroed, the main
    ''' form's labels return to "PRONTO." and Libera_Form runs. If a step raises, the steps after it
    ''' are skipped.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            ' State 1 means open. Closing an already closed recordset would raise.
            If TbNotaFaturamento.State = 1 Then TbNotaFaturamento.Close()
            TbNotaFaturamento = Nothing

            If TbNotaFaturamento_Total.State = 1 Then TbNotaFaturamento_Total.Close()
            TbNotaFaturamento_Total = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            ' These totals live outside this handler, so they are zeroed to keep this invoice's
            ' values from reaching a later use.
            Vl_Pre_Emprego = 0
            Vl_ICMS_Total_NF = 0

            frm_Principal.st_Status.Text = "PRONTO."
            frm_Principal.lbl_Produto.Text = "PRONTO."

            Application.DoEvents()

            Call Libera_Form(Me)

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Each branch compares the key with a configured Cd_ code and fires only when Shift is not
    ''' held. Handled is left False, so the event is not marked as consumed.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            If (e.KeyCode = Cd_Novo) And (e.Shift = 0) Then
                e.Handled = False
                Call Novo(0)
                If txt_Codigo.Enabled Then txt_Codigo.Focus()
            ElseIf (e.KeyCode = Cd_Salvar) And (e.Shift = 0) Then
                e.Handled = False
                Call Gravar(0)
            ElseIf (e.KeyCode = Cd_Pesquisar) And (e.Shift = 0) Then

                e.Handled = False

                ' Before a search, users allowed to change records are asked to save. This happens
                ' only while btn_Editar is disabled and the record exists, and No is the default
                ' button. Answering No clears the error marks.
                If (TbPermissoes.Fields("X_ALTERAR").Value = True) Then
                    If (btn_Editar.Enabled = False) Then
                        If (Verifica_Localizar(lbl_Cod.Text, "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO", 0) = True) Then
                            If (MsgBox("Salvar Registro?", _
                                       MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, _
                                       My.Application.Info.Title) = vbYes) Then
                                Call Gravar(0)
                            Else
                                frm_Principal.ErrorProvider.Clear()
                            End If
                        End If
                    End If
                End If

                ' If errors are still marked, for example after a save that failed, the search is
                ' abandoned.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then Exit Sub

                ' frm_Nome is set before the search form opens.
                frm_Nome = Me.Name

                Call Centra_Pesquisa(frm_PesqNotas_Faturamento, "frm_Notas_Faturamento")

                Call Localizar()

            ElseIf (e.KeyCode = Cd_Imprimir) And (e.Shift = 0) Then
                e.Handled = False

            ElseIf (e.KeyCode = Cd_Editar) And (e.Shift = 0) Then
                e.Handled = False
                Call Alterar()
            ElseIf (e.KeyCode = Cd_Excluir) And (e.Shift = 0) Then
                e.Handled = False
                Call Excluir()
            ElseIf (e.KeyCode = Cd_Cancelar) And (e.Shift = 0) Then
                e.Handled = False
                ' Focus moves to the code field before Cancelar runs.
                If txt_Codigo.Enabled Then txt_Codigo.Focus()
                Call Cancelar()
            ElseIf (e.KeyCode = Cd_InfoTab) And (e.Shift = 0) Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_NOTAS_FATURAMENTO", "SEL_NOTAS_FATURAMENTO")
            ElseIf (e.KeyCode = Cd_Sair) And (e.Shift = 0) Then
                e.Handled = False
                Me.Close()

            End If

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Notas_Faturamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Every key press on the form is passed to Enter_Tab.
            Call Enter_Tab(Me, e)

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click

        Try

            ' The button sends the key bound to Cd_Novo, named by Busca_Descricao_Tecla, instead
            ' of calling Novo directly.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
