' Declares the designer-generated controls and private settings fields of the notes form, and
' handles the click, focus, key and validation events of its header fields. Text boxes share one
' cycle: GotFocus calls ComFocus with a hint, KeyPress (where present) passes each key through
' Numeros, NumerosD or Letras, and LostFocus calls SemFocus. Their Validating handlers return
' early while the text matches the shared txt_DescCampo; otherwise they look up a description with
' Busca_Campo_Tabela and set the label and the ErrorProvider. A code that finds a note is stored
' in Codigo_Pesquisado before Localizar loads it. Many handlers wrap their work in Try and report
' exceptions, with the method name, through Trata_Erros.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Friend WithEvents btn_Reprocessar_Contas_AReceber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Complementares As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Imprimir_Romaneio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Contratos_Vinculados As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents ed_VlAproxTributos As System.Windows.Forms.TextBox
    Friend WithEvents lab_VlRetencoes_Produtos As System.Windows.Forms.Label
    Friend WithEvents ed_VlRetencoes_Produtos As System.Windows.Forms.TextBox
    Friend WithEvents btn_UF_Consumo_Produtos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Limpar_Zerar_Quantidade_Entrega As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel42 As System.Windows.Forms.Panel
    Friend WithEvents Panel41 As System.Windows.Forms.Panel
    Friend WithEvents Panel40 As System.Windows.Forms.Panel
    Friend WithEvents Panel39 As System.Windows.Forms.Panel
    Friend WithEvents Panel38 As System.Windows.Forms.Panel
    Friend WithEvents Panel37 As System.Windows.Forms.Panel
    Friend WithEvents Panel36 As System.Windows.Forms.Panel
    Friend WithEvents Panel35 As System.Windows.Forms.Panel
    Friend WithEvents Panel34 As System.Windows.Forms.Panel
    Friend WithEvents pnl_Desconto As System.Windows.Forms.Panel
    Friend WithEvents Panel32 As System.Windows.Forms.Panel
    Friend WithEvents Panel31 As System.Windows.Forms.Panel
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Moeda As System.Windows.Forms.Panel
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lay_Produto As System.Windows.Forms.Panel
    Friend WithEvents lbl_Convenio As System.Windows.Forms.Label
    Friend WithEvents btn_Vincular_Contratos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lab_VlTotal_Materiais_Contrato As System.Windows.Forms.Label
    Friend WithEvents ed_VlTotal_Materiais_Contrato As System.Windows.Forms.TextBox
    Friend WithEvents btn_Imprimir_Numeros_Serie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_VisualizarDanfeSimplificado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_ImprimirEtiquetaNF_Volumes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnl_Tabela_Preco As System.Windows.Forms.Panel
    Friend WithEvents txt_Tabela_Preco As System.Windows.Forms.TextBox
    Friend WithEvents btn_Tabela_Preco As System.Windows.Forms.Button
    Friend WithEvents lbl_Tabela_Preco As System.Windows.Forms.Label
    Friend WithEvents btn_Reprocessar_Faturamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_DocumentosDeArrecadacaoReferenciados As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnl_Ind_Pres As System.Windows.Forms.Panel
    ''' <summary>
    ''' While nothing is selected, SelectedIndex is -1 and SelectedItem is Nothing. Code that reads
    ''' the choice from this combo, or from cmb_Nr_Destino_Operacao, must handle that state.
    ''' </summary>
    Friend WithEvents cmb_Nr_Ind_Pres As System.Windows.Forms.ComboBox
    Friend WithEvents Label300 As System.Windows.Forms.Label
    Friend WithEvents Pnl_Destino_Operacao As System.Windows.Forms.Panel
    Friend WithEvents cmb_Nr_Destino_Operacao As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnl_TabelaContabil As System.Windows.Forms.Panel
    Friend WithEvents txt_TabelaContabil As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btn_TabelaContabil As System.Windows.Forms.Button
    Friend WithEvents lbl_TabelaContabil As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    ''' <summary>
    ''' These two use the unqualified name Label, unlike the fully qualified fields above. They
    ''' therefore depend on System.Windows.Forms being imported for this file or project. If another
    ''' imported namespace also defines Label, the name becomes ambiguous.
    ''' </summary>
    Friend WithEvents Label55 As Label
    Friend WithEvents Label56 As Label

    '------------------------------------------------------------------------------
    ''' <summary>
    ''' Integer fields start at 0 before anything assigns them, so 0 here cannot tell an unloaded
    ''' setting apart from a loaded value of 0. The same applies to Nr_Tributacao.
    ''' </summary>
    Private Nr_Regime_Apuracao_Custo As Integer
    Private Nr_Tributacao As Integer
    ''' <summary>
    ''' Percentages and amounts in this class are held as String, here and in Pr_Desconto,
    ''' Pr_Maximo_Desconto_Usuario, Vl_Pre_Emprego, Vl_Base_GNRE_ST, VL_GNRE_ST, Vl_ICMS_Total_NF
    ''' and the discount fields. Each one has to be converted before arithmetic. Val reads only a
    ''' period as the decimal separator and stops at a comma, while CDbl and CDec follow the current
    ''' culture. For example, "12,5" gives 12 with Val but 12.5 with CDbl under a comma-decimal
    ''' culture. As strings they also start as Nothing, not zero.
    ''' </summary>
    Private Pr_Credito_Simples_Nacional As String
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    Private X_Detalhar_Custos_Automatico As Boolean
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    Private X_Alterou_Valores As Boolean
    '------------------------------------------------------------------------------
    Private X_Gera_Danfe_Paisagem_Retrato As Byte
    '------------------------------------------------------------------------------
    Private X_Gera_Creditos As Boolean
    '------------------------------------------------------------------------------
    Private Vl_Pre_Emprego As String
    '------------------------------------------------------------------------------
    Private Cod_Tipo_Empresa As Long
    Private Desc_Especie As String
    Private Desc_Marca As String
    ''' <summary>
    ''' Chooses the provider branch in btn_ConsultaSituacaoNFSe_Click: the XSD folder, whether the
    ''' request is schema-validated and whether the record is reloaded afterwards. A blank value or
    ''' "NÃO CONFIGURADO" ends that routine with a message. As a String field it is Nothing until
    ''' assigned, and Trim turns Nothing into an empty string, so an unset field takes the blank
    ''' branch.
    ''' </summary>
    Private Ds_Software_NFSE As String
    ''' <summary>
    ''' btn_ConsultaSituacaoNFSe_Click refuses to run unless this is True. As a Boolean field it
    ''' starts False, so the status query stays blocked until something sets it.
    ''' </summary>
    Private X_Serie_NFSE As Boolean
    Private X_Serie_NFS As Boolean
    '------------------------------------------------------------------------------
    Private X_Data_Hora_Saida_NF As Boolean
    '------------------------------------------------------------------------------
    Private Vl_ICMS_Total_NF As String
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
#Region "Eventos dos campos e botões"

    ''' <summary>
    ''' Calls Documento_Cancela and catches whatever it throws, so a failure during cancellation is
    ''' reported through Trata_Erros instead of leaving the click event.
    ''' </summary>
    Private Sub btn_CancelaNF_Click(sender As Object, e As EventArgs) Handles btn_CancelaNF.Click
        Try
            Call Documento_Cancela()
        Catch ex As Exception
            ' MethodInfo.GetCurrentMethod is the shared MethodBase member reached through the
            ' derived class, so it yields the same handler name as the MethodBase.GetCurrentMethod
            ' calls used elsewhere.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the handlers that use Try, this one has none, so an exception from Copiar_Registro
    ''' goes to the code that raised the click event.
    ''' </summary>
    Private Sub btn_Copiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Copiar.Click
        Copiar_Registro()
    End Sub

    ''' <summary>
    ''' ed_Status.Text = 2 is a numeric comparison, so blank or non-numeric status text throws a
    ''' conversion error, and with no Try here it leaves the handler. Mid keeps the first three
    ''' characters of ed_Status_NFE, so any status text that begins with 100 qualifies.
    ''' </summary>
    Private Sub btn_DisponibilizarArquivoXMLNFeViaFTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_DisponibilizarArquivoXMLNFeViaFTP.Click
        ' Only a billed note (status 2) whose NF-e was authorised (status "100") is sent.
        If ed_Status.Text = 2 And Mid(ed_Status_NFE.Text, 1, 3) = "100" Then
            ' The "_Danfe" tag on frm_Chamou is assigned before Arquivo_XML_FTP(True), so it is
            ' already in place during that call.
            frm_Chamou = Me.Name & "_Danfe"
            Arquivo_XML_FTP(True)
        End If
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

    Private Sub btn_ImprimirFatura_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ImprimirFatura.Click
        Relatorio_Fatura()
    End Sub

    ''' <summary>
    ''' ed_Status.Text &lt;&gt; 4 converts the text to a number, so "04" also counts as 4, while
    ''' blank or non-numeric text throws a conversion error that no Try here catches.
    ''' </summary>
    Private Sub btn_ImprimirLancamentoAtual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ImprimirLancamentoAtual.Click
        ' The check report is not printed for a cancelled note (status 4).
        If ed_Status.Text <> 4 Then
            Relatorio_Conferencia()
        End If
    End Sub

    Private Sub btn_ImprimirLaudo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ImprimirLaudo.Click
        Relatorio_Laudo()
    End Sub

    ''' <summary>
    ''' Ensures the note has a numeric code, saving it first when it has none, and then reloads it
    ''' through Localizar.
    ''' </summary>
    Private Sub btn_InformacoesDeExportacao_Click(sender As Object, e As EventArgs) Handles btn_InformacoesDeExportacao.Click
        Try
            ' A new note is saved first; one the user may change is saved on request.
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                ' The second IsNumeric check stops the handler when lbl_Cod is still not numeric
                ' after Gravar(0), so Localizar never runs without a code.
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True AndAlso btn_Editar.Enabled = False Then
                If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    Gravar(0)
                End If
            End If

            ' The label text is converted implicitly into Codigo_Pesquisado. This must come before
            ' Localizar, which loads the note by that code.
            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The "_Moeda" tag goes into frm_Nome before Centra_Pesquisa opens frm_PesqPadrao on
    ''' frm_Financeiro_Moedas. txt_Moeda is checked only after the search returns, so the rate is
    ''' fetched only when the box then holds a number.
    ''' </summary>
    Private Sub btn_Moeda_Click(sender As System.Object, e As System.EventArgs) Handles btn_Moeda.Click
        Try
            frm_Nome = Me.Name & "_Moeda"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Financeiro_Moedas")
            If IsNumeric(txt_Moeda.Text) Then Call Get_Cotacao_Moeda()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the frm_Nome tag and opens the entity search. Unlike btn_Moeda_Click, nothing here
    ''' reads the box afterwards; the description is filled by
    ''' txt_Transportador_Redespacho_Validating.
    ''' </summary>
    Private Sub btn_Transportador_Redespacho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Transportador_Redespacho.Click
        Try
            frm_Nome = Me.Name & "_Transportador_Redespacho"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Transportador")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the txt_ handlers, this one has no txt_DescCampo check and never sets e.Cancel. An
    ''' unknown code shows the error icon, but focus can still leave the box.
    ''' </summary>
    Private Sub ed_Status_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ed_Status.Validating
        Try
            If IsNumeric(ed_Status.Text) Then
                ' IsNumeric accepts decimals and CLng rounds them to even, so "2.5" looks up
                ' status 2 and "3.5" looks up status 4. An empty result from Busca_Campo_Tabela is
                ' treated as no match.
                Dim Ds_Status As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_STATUS", "DBO.TBL_STATUS", "CD_STATUS = " & CLng(ed_Status.Text))
                If Ds_Status = "" Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Nenhum Status com este Código")
                Else
                    lbl_Status.Text = Ds_Status
                    Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
                End If
            Else
                ' Blank or non-numeric text clears both the description and any error icon, with
                ' no lookup.
                lbl_Status.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Of the GotFocus handlers here, only txt_Moeda and txt_Transportador_Redespacho pass 1 as
    ''' ComFocus's third argument, and those are the two fields whose KeyDown opens a search.
    ''' </summary>
    Private Sub txt_Codigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.GotFocus
        ComFocus(txt_Codigo, "Código para Pesquisar.", 0)
    End Sub

    ''' <summary>
    ''' The typed character is replaced by the code Numeros returns. Convert.ToChar throws if that
    ''' Integer lies outside 0 to 65535.
    ''' </summary>
    Private Sub txt_Codigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Codigo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Codigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.LostFocus
        SemFocus(txt_Codigo, 1)
    End Sub

    ''' <summary>
    ''' Treats the typed code as a search key. A match loads that note, and a miss warns, clears the
    ''' box and starts a new entry.
    ''' </summary>
    Private Sub txt_Codigo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo.Validating
        Try
            If txt_Codigo.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Codigo.Text) Then
                ' Only notes of the current company and branch are found.
                If Busca_Count("DBO.TBL_NOTAS_FATURAMENTO", "(CD_LANCAMENTO = " & CLng(txt_Codigo.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")") > 0 Then
                    ' CLng rounds, so typing 3.7 makes both the count filter and this assignment
                    ' use code 4. Using the same conversion in both keeps Localizar on the record
                    ' that was counted.
                    Codigo_Pesquisado = CLng(txt_Codigo.Text)
                    Call Localizar()
                Else
                    MsgBox("Nenhum Registro Localizado!" & vbNewLine &
                           "O Código Digitado é Utilizado Apenas para Pesquisa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    ' Focus is sent back only while the box is enabled. The text is then cleared
                    ' and Novo(0) starts a blank entry. e.Cancel is never set, so validation does
                    ' not hold focus here.
                    If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
                    txt_Codigo.Text = ""
                    Call Novo(0)
                End If
            End If

            ' This is reached for numeric and non-numeric input alike, so a blank or non-numeric
            ' code changes nothing but the status bar text.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Especie_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Especie.GotFocus
        Call ComFocus(txt_Especie, "Espécie do Documento.", 0)
    End Sub

    Private Sub txt_Especie_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Especie.LostFocus
        Call SemFocus(txt_Especie, 1)
    End Sub

    Private Sub txt_Lacres_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lacres.GotFocus
        ComFocus(txt_Lacres, "Número dos Lacres.", 0)
    End Sub

    Private Sub txt_Lacres_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lacres.LostFocus
        SemFocus(txt_Lacres, 1)
    End Sub

    Private Sub txt_Lacres_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Lacres.Validating
        Try
            ' Unlike the other Validating handlers, this one trims the text before comparing it
            ' with txt_DescCampo, so spaces added around an unchanged value do not count as a
            ' change.
            If Trim(txt_Lacres.Text) = txt_DescCampo Then Exit Sub

            ' The seal numbers go into the notes, on a new line when there are notes already, in
            ' place of the line the seals had when the box was entered (txt_DescCampo).
            Dim Linhas As New List(Of String)(txt_OBS.Text.Split({vbNewLine}, StringSplitOptions.None))
            ' The notes are split on vbNewLine (CR LF) only, so lines separated by a bare LF stay
            ' as one entry. Remove deletes only the first line equal to the old seals, so a
            ' duplicate of that line stays.
            If Trim(txt_DescCampo) <> "" Then Linhas.Remove(txt_DescCampo)
            ' Notes that hold only blank lines are emptied, so the seals become the sole line. For
            ' example, empty notes split to one empty entry, the join is blank, the list is
            ' cleared, and seals "L1" give notes "L1".
            If Trim(String.Join("", Linhas)) = "" Then Linhas.Clear()
            ' Even empty seals are appended. For example, notes "ABC" + CRLF + "L1" with old seals
            ' "L1" and new text "" become "ABC" followed by a CRLF and an empty last line.
            Linhas.Add(txt_Lacres.Text)
            txt_OBS.Text = String.Join(vbNewLine, Linhas)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Local_Embarque_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Local_Embarque.GotFocus
        ComFocus(txt_Local_Embarque, "Local do Embarque.", 0)
    End Sub

    Private Sub txt_Local_Embarque_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Local_Embarque.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Local_Embarque_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Local_Embarque.LostFocus
        SemFocus(txt_Local_Embarque, 1)
    End Sub

    Private Sub txt_Marca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Marca.GotFocus
        Call ComFocus(txt_Marca, "Informe a Marca.", 0)
    End Sub

    Private Sub txt_Marca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Marca.LostFocus
        Call SemFocus(txt_Marca, 1)
    End Sub

    Private Sub txt_Moeda_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_Moeda.GotFocus
        Call ComFocus(txt_Moeda, "Código da Moeda.", 1)
    End Sub

    ''' <summary>
    ''' The key held in Cd_Campo_Pesq opens the same search as the button. The key arguments are
    ''' passed on as the click's EventArgs, which btn_Moeda_Click does not read.
    ''' </summary>
    Private Sub txt_Moeda_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Moeda.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Moeda_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Moeda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Moeda.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Moeda_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_Moeda.LostFocus
        Call SemFocus(txt_Moeda, 1)
    End Sub

    ''' <summary>
    ''' An unknown code sets e.Cancel, so focus stays in the box until a valid code is typed or the
    ''' text is made non-numeric, which clears the label and passes.
    ''' </summary>
    Private Sub txt_Moeda_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Moeda.Validating
        Try
            If txt_Moeda.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Moeda.Text) Then
                Dim Ds_Moeda As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_MOEDA_SINGULAR", "DBO.SEL_FINANCEIRO_MOEDAS", "CD_MOEDA = " & CLng(txt_Moeda.Text))
                If Ds_Moeda = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    lbl_Moeda.Text = Ds_Moeda
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")
                    ' The rate is fetched only after a successful lookup. Unchanged text exits
                    ' early above, so leaving the box without editing does not fetch it again.
                    Call Get_Cotacao_Moeda()
                End If
            Else
                ' Non-numeric or empty text clears only the description. txt_VlCotacao is not
                ' touched in this branch.
                lbl_Moeda.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrOrdemCompra_GotFocus(sender As Object, e As EventArgs) Handles txt_NrOrdemCompra.GotFocus
        Call ComFocus(txt_NrOrdemCompra, "Número da Ordem de Compra.", 0)
    End Sub

    Private Sub txt_NrOrdemCompra_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrOrdemCompra.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_NrOrdemCompra_LostFocus(sender As Object, e As EventArgs) Handles txt_NrOrdemCompra.LostFocus
        Call SemFocus(txt_NrOrdemCompra, 1)
    End Sub

    ''' <summary>
    ''' The duplicate search runs in Verifica_Ordem_Compra, which catches its own exceptions. This
    ''' handler has no Try of its own.
    ''' </summary>
    Private Sub txt_NrOrdemCompra_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_NrOrdemCompra.Validating
        If txt_NrOrdemCompra.Text = txt_DescCampo Then Exit Sub
        If Trim(txt_NrOrdemCompra.Text) <> "" Then
            ' A repeated order number is only a warning.
            Call Verifica_Ordem_Compra()
            ' The error icon is cleared even when a duplicate was reported. An empty number skips
            ' this branch, so any earlier icon stays as it was.
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrOrdemCompra, "")
        End If
    End Sub

    ''' <summary>
    ''' Warns when the purchase order number already stands on another note of the same customer.
    ''' </summary>
    Private Sub Verifica_Ordem_Compra()
        Try
            ' Both a non-blank order number and a numeric customer code are required. Until the
            ' customer is filled in, the check is skipped with no message and the status bar is
            ' left unchanged.
            If Trim(txt_NrOrdemCompra.Text) = "" OrElse Not IsNumeric(txt_Cliente.Text) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando OC Outros Lançamentos."
            ' DoEvents lets the waiting text paint before the blocking lookup.
            Application.DoEvents()

            ' Apostrophes are doubled so the number stays inside the SQL literal. For example,
            ' O'12 becomes 'O''12'. The customer code goes through CLng, so it is always written
            ' as an integer.
            Dim Filtro As String = "(NR_ORDEM_COMPRA = '" & Replace(txt_NrOrdemCompra.Text, "'", "''") & "') AND (CD_CLIENTE = " & CLng(txt_Cliente.Text) & ")"
            ' A saved note excludes its own code, so validating the note's own order number again
            ' does not warn. A new note has no code, so every match counts.
            If IsNumeric(lbl_Cod.Text) Then Filtro &= " AND (CD_LANCAMENTO <> " & CLng(lbl_Cod.Text) & ")"

            Dim OC As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO", Filtro)
            ' An empty or non-numeric result from Busca_Campo_Tabela is treated as no match. Only
            ' the returned code is shown in the warning.
            If IsNumeric(OC) Then
                MsgBox("Ordem de Compra já Informado em Outro Lançamento!" & vbNewLine & "Código Lançamento: " & OC, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Transportador_Redespacho_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador_Redespacho.GotFocus
        ComFocus(txt_Transportador_Redespacho, "Código do Transportador de Redespacho.", 1)
    End Sub

    Private Sub txt_Transportador_Redespacho_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Transportador_Redespacho.KeyDown
        Try
            ' Same search shortcut as txt_Moeda_KeyDown, opening the carrier search through the
            ' button's handler.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Transportador_Redespacho_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Transportador_Redespacho_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Transportador_Redespacho.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Transportador_Redespacho_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador_Redespacho.LostFocus
        SemFocus(txt_Transportador_Redespacho, 1)
    End Sub

    Private Sub txt_Transportador_Redespacho_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Transportador_Redespacho.Validating
        Try
            If txt_Transportador_Redespacho.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Transportador_Redespacho.Text) Then
                ' Only entities flagged as carriers count.
                Dim Ds_Entidade As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_ENTIDADE", "DBO.TBL_ENTIDADES", "CD_ENTIDADE = " & CLng(txt_Transportador_Redespacho.Text) & " AND X_Transportador = 1")
                If Ds_Entidade = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador_Redespacho, "Nenhum Transportador com este Código")
                    ' e.Cancel holds focus while the code matches no carrier. That includes an
                    ' entity that exists but has X_Transportador different from 1.
                    e.Cancel = True
                Else
                    ' The carrier's line goes into the observations once, as the note is invoiced.
                    lbl_Transportador_Redespacho.Text = Ds_Entidade
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador_Redespacho, "")
                End If
            Else
                ' Blank or non-numeric text clears the carrier name and the error icon, and focus
                ' may leave.
                lbl_Transportador_Redespacho.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador_Redespacho, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_UF_Embarque_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_UF_Embarque.GotFocus
        ComFocus(txt_UF_Embarque, "UF do Embarque.", 0)
    End Sub

    Private Sub txt_UF_Embarque_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_UF_Embarque.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_UF_Embarque_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_UF_Embarque.LostFocus
        SemFocus(txt_UF_Embarque, 1)
    End Sub

    Private Sub txt_UF_Embarque_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_UF_Embarque.Validating
        Try
            If txt_UF_Embarque.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_UF_Embarque.Text) <> "" Then
                ' The UF is matched as typed, with apostrophes doubled so the SQL literal stays
                ' intact. A blank value never reaches the query and only clears the label in the
                ' branch below.
                Dim Ds_Estado As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_ESTADO", "DBO.TBL_ENDERECO_ESTADOS", "DS_UF = '" & Replace(txt_UF_Embarque.Text, "'", "''") & "'")
                If Ds_Estado = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_UF_Embarque, "Nenhum Registro com este Código.")
                    ' As with the other lookups, an unknown UF holds focus until the text matches
                    ' a state or is cleared.
                    e.Cancel = True
                Else
                    lbl_UF_Embarque.Text = Ds_Estado
                    Provider_Erro(frm_Principal.ErrorProvider, txt_UF_Embarque, "")
                End If
            Else
                lbl_UF_Embarque.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_UF_Embarque, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlCotacao_GotFocus(sender As Object, e As System.EventArgs) Handles txt_VlCotacao.GotFocus
        Call ComFocus(txt_VlCotacao, "Valor da Cotação da Moeda.", 0)
    End Sub

    Private Sub txt_VlCotacao_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlCotacao.KeyPress
        ' NumerosD gets the key code and the text of Me.ActiveControl rather than txt_VlCotacao by
        ' name, so its result depends on the control the form reports as active.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlCotacao_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlCotacao.LostFocus
        Call SemFocus(txt_VlCotacao, 1)
    End Sub

    Private Sub txt_VlCotacao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlCotacao.Validating
        Try
            If txt_VlCotacao.Text = txt_DescCampo Then Exit Sub
            ' Any edited rate, including an emptied box, goes straight to Formata_Campos. Nothing
            ' here checks the value first.
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
