' Handles the events of a form that collects a date range, a company code, a branch code and a
' folder, and writes a text file of accounting entries built from the origins ticked in a
' checklist. Each field's GotFocus, LostFocus and KeyPress handlers pass through shared helpers.
' Its Validating handler checks the value, and the two date fields fill each other in. Company and
' branch codes are checked against database tables over the shared CnBanco connection, and the
' branch lookup also uses the shared Codigo_Empresa. ExportarProsoft turns the checklist into a
' combined flag value and hands it, with the raw field texts, to a Prosoft object whose layout
' text becomes the file.
Imports System.IO
Imports System.Text
Imports System.Reflection

Partial Public Class frm_Exportar_Contabilidade_Layout_Fixo

    Inherits System.Windows.Forms.Form

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try

            ' The key description for Cd_Sair is wrapped in braces, as SendKeys syntax requires,
            ' so leaving the form runs through the same handling as pressing that key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.GotFocus

        ' ComFocus receives the prompt text shown for the field, and SemFocus undoes it on
        ' LostFocus; the same pairing is used for every field here.
        Call ComFocus(txt_DtInicial, "Data Inicial.", 0)

    End Sub
    Private Sub txt_DtInicial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.LostFocus

        Call SemFocus(txt_DtInicial, 1)

    End Sub
    Private Sub txt_DtInicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress

        ' The typed character is replaced by the one whose code Numeros returns for the typed
        ' code; all four entry fields apply this same rule.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating

        Try

            ' An empty field only gets an error mark and leaves without setting e.Cancel, so the
            ' user can still move focus away.
            If txt_DtInicial.Text = "" Then

                Call Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")

                Exit Sub

            End If

            ' Only text made of spaces reaches this test, since the empty case has already exited;
            ' that case clears the final date.
            If Trim(txt_DtInicial.Text) = "" Then

                txt_DtFinal.Text = ""

            Else

                '' Valida Data Inicial e de Vencimento

                If Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then

                    ' Cancelling keeps focus in the field until Format_Data accepts the text.
                    e.Cancel = True

                    Exit Sub

                Else

                    ' For example, typing a valid initial date while the final field holds no
                    ' valid date copies the initial date into it, giving a one-day range.
                    If Not IsDate(txt_DtFinal.Text) Then

                        txt_DtFinal.Text = txt_DtInicial.Text

                    End If

                End If

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    Private Sub txt_DtFinal_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtFinal.GotFocus

        Call ComFocus(txt_DtFinal, "Data Final.", 0)

    End Sub
    Private Sub txt_DtFinal_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtFinal.LostFocus

        Call SemFocus(txt_DtFinal, 1)

    End Sub
    Private Sub txt_DtFinal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating

        Try

            ' Mirrors the initial-date handler: empty text is flagged but focus may still leave.
            If txt_DtFinal.Text = "" Then

                Call Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatório.")

                Exit Sub

            End If

            If Trim(txt_DtFinal.Text) = "" Then

                txt_DtFinal.Text = ""

            Else

                '' Valida Data Inicial e de Vencimento

                If Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then

                    e.Cancel = True

                    Exit Sub

                Else

                    ' Filling in the final date first also seeds an invalid or blank initial date
                    ' with the same value.
                    If Not IsDate(txt_DtInicial.Text) Then

                        txt_DtInicial.Text = txt_DtFinal.Text

                    End If

                End If

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus

        Try

            Call ComFocus(txt_Empresa, "Código da Empresa.", 1)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus

        Try

            Call SemFocus(txt_Empresa, 1)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown

        Try

            ' The search key opens the same lookup as the button beside the field.
            If e.KeyCode = Cd_Campo_Pesq Then

                Call btn_Empresa_Click(sender, e)

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating

        Try

            ' When the text equals txt_DescCampo, no lookup is done and the field is left as it
            ' is.
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Empresa.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Empresa."

                ' DoEvents lets the status text repaint before the blocking query runs.
                Application.DoEvents()

                Dim Rs As New ADODB.Recordset
                Dim Cmd As New ADODB.Command : Cmd.ActiveConnection = CnBanco
                Dim SQL As String

                ' A client-side cursor makes RecordCount hold the real row count, which the
                ' zero-row test below depends on.
                Rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQL = "SELECT CD_EMPRESA, DS_EMPRESA " & _
                      "FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = ?"

                Cmd.CommandText = SQL
                ' The code is passed as a parameter whose size is the text length, never below 1.
                Cmd.Parameters.Append(Cmd.CreateParameter("CD_EMPRESA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Me.txt_Empresa.Text)), Me.txt_Empresa.Text))

                ' In ADO, 2 and 1 are the dynamic cursor type and the read-only lock type.
                Rs.Open(Cmd, , 2, 1)

                SQL = String.Empty

                ' No matching row marks the field and cancels validation, so focus stays until a
                ' valid code is entered.
                If Rs.RecordCount = 0 Then

                    Call Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")

                    e.Cancel = True

                Else

                    Me.lbl_Empresa.Text = Rs.Fields("DS_EMPRESA").Value
                    ' Passing an empty message clears any earlier error mark on the field.
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "")

                End If

                Rs.Close()
                Rs = Nothing

            Else

                ' Non-numeric text clears the description and marks the field, but does not
                ' cancel, so focus can still move on.
                Me.lbl_Empresa.Text = ""

                Call Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    Private Sub btn_Empresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click

        Try

            ' The shared frm_Nome holds this form's name by the time Centra_Pesquisa opens the
            ' search form.
            frm_Nome = Me.Name

            Call Centra_Pesquisa(My.Forms.frm_PesqEmpresa, "frm_Empresa", False)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    Private Sub txt_Filial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Filial.GotFocus

        Call ComFocus(txt_Filial, "Código da Filial.", 1)

    End Sub
    Private Sub txt_Filial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Filial.LostFocus

        Call SemFocus(txt_Filial, 1)

    End Sub
    Private Sub txt_Filial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then

                Call btn_Filial_Click(sender, e)

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating

        Try

            ' Unlike the company field, empty text is tested before the txt_DescCampo check, so an
            ' empty branch always clears its description.
            If txt_Filial.Text = "" Then

                Call Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")

                Me.lbl_Filial.Text = ""

                Exit Sub

            End If

            If txt_Filial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Filial.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Filial."

                Application.DoEvents()

                Dim Rs As New ADODB.Recordset
                Dim Cmd As New ADODB.Command : Cmd.ActiveConnection = CnBanco
                Dim SQL As String

                Rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' The branch is looked up only within the company held in Codigo_Empresa, so the
                ' same branch code under another company does not match.
                SQL = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = ? AND CD_EMPRESA = " & Codigo_Empresa

                Cmd.CommandText = SQL
                Cmd.Parameters.Append(Cmd.CreateParameter("CD_FILIAL", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Me.txt_Filial.Text)), Me.txt_Filial.Text))

                Rs.Open(Cmd, , 2, 1)

                SQL = String.Empty

                If Rs.RecordCount = 0 Then

                    Call Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                    e.Cancel = True
                Else

                    Me.lbl_Filial.Text = Rs.Fields("DS_FILIAL").Value
                    Call Provider_Erro(ErrorProvider, txt_Filial, "")

                End If

                Rs.Close()
                Rs = Nothing

            Else

                Me.lbl_Filial.Text = ""

                Call Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click

        Try

            frm_Nome = Me.Name

            Call Centra_Pesquisa(My.Forms.frm_PesqFilial, "frm_Filial", False)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
    ''' <summary>
    ''' Builds the origin flags, stops when none is ticked, then writes the Prosoft layout to a
    ''' file. It also logs the path, elapsed time and record count in the TreeView. Any exception
    ''' goes to Trata_Erros, and the Using block still disposes the writer.
    ''' </summary>
    Private Sub ExportarProsoft()
        Try

            Dim origens = SelecionarOpcoesOrigensLancamentos()
            If Not ExisteFlagSelecionada(origens) Then Exit Sub

            Dim dataHoraInicio As DateTime = Now()
            Static dataHoraFim As DateTime
            Dim tempDecorrido As TimeSpan
            'DEFINE AS VARIÁVEIS DE CONTROLE=======================================================================================
            Dim nomeArquivo As String = "CTBLCTOS" & Codigo_Empresa.ToString.PadLeft(4, "0"c)
            ' With Codigo_Empresa = 7, the name becomes CTBLCTOS0007 and the file is
            ' CTBLCTOS0007.txt inside the chosen folder.
            Dim arquivoExportacao As String = txt_Caminho_Arquivo.Text & "\" & nomeArquivo & ".txt"

            ' The folder is created when missing, so StreamWriter does not fail on a path that
            ' does not exist yet.
            If Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
                Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If
            ' False overwrites any earlier file of the same name, and Encoding.Default writes in
            ' the system's ANSI code page instead of UTF-8.
            Using objStream As New StreamWriter(arquivoExportacao, False, Encoding.Default)

            ' The generator receives the date and code fields as raw text, so their validity rests
            ' on the Validating handlers above.
            Dim prosoft = New TalneTix.Negocios.Exportacoes.Prosoft.Prosoft(origens, txt_Empresa.Text, txt_Filial.Text, txt_DtInicial.Text, txt_DtFinal.Text)
            objStream.Write(prosoft.GerarLayout())

            objStream.Close() 'FINALIZA A GRAVAÇÃO DO ARQUIVO

            dataHoraFim = Now()
            tempDecorrido = dataHoraFim.Subtract(dataHoraInicio)

            TreeView.Nodes.Add("Informações Arquivo Plano de Contas.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & nomeArquivo & ".txt")
            ' Both figures are totals of the same span; 90 seconds prints 1.5 minutes and 90
            ' seconds, each with six decimals.
            TreeView.Nodes.Add("Tempo decorrido: " & tempDecorrido.TotalMinutes.ToString("0.000000") & " minutos e " & tempDecorrido.TotalSeconds.ToString("0.000000") & " segundos")
            ' NumeroRegistros is read after GerarLayout has produced the file content.
            TreeView.Nodes.Add("Número de Lançamentos Contábeis Gerados: " & prosoft.NumeroRegistros)

            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            dataHoraInicio = Now()
            tempDecorrido = dataHoraInicio.Subtract(dataHoraInicio)
            End Using

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Maps checklist positions 0 to 9 to origins by index, so reordering the checklist items
    ''' changes which origin each one selects. When nothing is ticked, the result is the enum's zero
    ''' value.
    ''' </summary>
    Private Function SelecionarOpcoesOrigensLancamentos() As TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil

        Dim origens As TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil

        ' Each ticked item is OR-ed into the running value; ticking items 0 and 2 yields Manual Or
        ' Compras.
        If ckd_Opcoes_LctoContabil.GetItemChecked(0) = True Then '2
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.Manual)
        End If

        If ckd_Opcoes_LctoContabil.GetItemChecked(1) = True Then '8
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.Vendas)
        End If

        If ckd_Opcoes_LctoContabil.GetItemChecked(2) = True Then '32
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.Compras)
        End If

        If ckd_Opcoes_LctoContabil.GetItemChecked(3) = True Then '128
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.Bancario)
        End If

        If ckd_Opcoes_LctoContabil.GetItemChecked(4) = True Then '512
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.SPEDFiscal)
        End If

        If ckd_Opcoes_LctoContabil.GetItemChecked(5) = True Then '2048
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.EntradasNFSe)
        End If

        If ckd_Opcoes_LctoContabil.GetItemChecked(6) = True Then '8192
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.FluxoDeCaixa)
        End If

        If ckd_Opcoes_LctoContabil.GetItemChecked(7) = True Then '32768
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.RecuperaCheques)
        End If

        If ckd_Opcoes_LctoContabil.GetItemChecked(8) = True Then '524288
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.Folha)
        End If

        If ckd_Opcoes_LctoContabil.GetItemChecked(9) = True Then '131072
            origens = AdicionarOrigens(origens, TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil.Viagens)
        End If

        Dim prosoft = New TalneTix.Negocios.Exportacoes.Prosoft.Prosoft(origens, txt_Empresa.Text, txt_Filial.Text, txt_DtInicial.Text, txt_DtFinal.Text)

        Return origens

    End Function

    ''' <summary>
    ''' For an enum, Nothing compares as the zero value, so the first origin added comes back as is,
    ''' and later ones are combined with a bitwise Or.
    ''' </summary>
    Private Function AdicionarOrigens(origens As TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil, origemEnum As TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil) As TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil

        If origens = Nothing Then
            Return origemEnum
        End If

        Return origens Or origemEnum

    End Function

    ''' <summary>
    ''' A zero flag value means no checklist item was ticked; the user is warned and False makes
    ''' ExportarProsoft return before any file is created.
    ''' </summary>
    Private Function ExisteFlagSelecionada(origem As TalneTix.Entities.Exportacoes.Prosoft.Enums.OrigemLancamentoContabil)

        If origem = Nothing Then
            MsgBox("Selecione uma origem para gerar o arquivo!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Return False
        End If

        Return True

    End Function


    Private Sub ckd_Opcoes_LctoContabil_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

End Class
