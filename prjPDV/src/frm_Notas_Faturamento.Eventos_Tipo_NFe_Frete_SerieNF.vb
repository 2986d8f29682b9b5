' Event handlers of the invoicing form for the NF-e type, freight code, invoice series and FOB
' freight value fields, plus several related buttons. Each code field follows one pattern:
' GotFocus and LostFocus call ComFocus and SemFocus, KeyPress passes the character through a
' filter function, and the Cd_Campo_Pesq key opens the matching search or help. Its Validating
' handler then checks the text and fills a description label. Choosing a series, by typing or by
' search, runs Verifica_Serie_NF. It reads the series row, sets shared values such as
' X_Serie_NFSE, X_Serie_NFS and X_Digitacao_Retroativa, and decides which note and
' electronic-invoice controls are enabled. Verifica_Personalizacao_NFE then narrows those buttons
' by the NF-e and NFS-e license settings. Database reads use ADODB recordsets on
' ConexaoBd.CnBanco, opened through Abrir_RecordSet.
Imports System.ComponentModel
Imports System.Reflection
Imports ADODB
Imports nMivorio.TabOrder.Componentes
Imports Mivorio.Empresarial

Imports System.Runtime.InteropServices
Imports System.Security.Authentication
Imports Mivorio.Utilitarios.Procedimentos
Imports Mivorio.Design.Funcoes
Imports System.Threading.Thread
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing
Imports nMivorio.Configuracoes
Imports Mivorio.Empresaria.DBO
Imports System.Web.Services
Imports Pririro
Imports Pririro.Fiscal
Imports Mivorio.Utilitarios

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When the pressed key equals Cd_Campo_Pesq, the event is forwarded to the help button
    ''' handler, so the search key shows the same list of types as a click.
    ''' </summary>
    Private Sub txt_Tipo_NFe_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Tipo_NFe.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Tipo_NFe_Click(sender, e)
            End If
        Catch Excecao As Exception
            ' The exception text plus the current method name goes to Trata_Erros, so the report
            ' identifies the handler; every Try block in this file ends this way.
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The typed character is replaced by whatever Numeros returns for its character code, so
    ''' Numeros alone decides which keys reach the field; the freight and series fields use the same
    ''' filter.
    ''' </summary>
    Private Sub txt_Tipo_NFe_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tipo_NFe.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' This handler never sets e.Cancel, so focus may leave the field even on error; a bad value is
    ''' only signalled through Provider_Erro, and the field and its label are cleared.
    ''' </summary>
    Private Sub txt_Tipo_NFe_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Tipo_NFe.Validating
        Try

            If Not IsNumeric(Me.txt_Tipo_NFe.Text) Then

                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Tipo_NFe, "Tipo da NF-e é Obrigatória.")
                Me.txt_Tipo_NFe.Text = ""
                Me.lbl_Tipo_NFe.Text = ""

                Exit Sub
            ElseIf IsNumeric(Me.txt_Tipo_NFe.Text) Then
                ' Only the exact texts "1" to "7" pass. Numeric text such as "01" or "8" reaches
                ' Case Else and is rejected, even though IsNumeric accepted it.
                Select Case Me.txt_Tipo_NFe.Text
                    Case "1", "2", "3", "4", "5", "6", "7"
                    Case Else
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Tipo_NFe, "Tipo da NF-e INVÁLIDA!.")
                        Me.txt_Tipo_NFe.Text = ""
                        Me.lbl_Tipo_NFe.Text = ""

                        Exit Sub
                End Select
            End If

            ' Text equal to txt_DescCampo ends the handler before the description lookup and
            ' before the error indicator is cleared.
            If Me.txt_Tipo_NFe.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' The description comes from Get_Tipo_NFe for the accepted code, then an empty message
            ' clears any error still shown on the field.
            Me.lbl_Tipo_NFe.Text = Get_Tipo_NFe(txt_Tipo_NFe.Text)
            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Tipo_NFe, "")

        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Tipo_NFe_Click(sender As Object, e As System.EventArgs) Handles btn_Tipo_NFe.Click

        Try

            ' Shows the type codes in a message box; nothing is written back to txt_Tipo_NFe, so
            ' the user still types the code. The list shows 1, 3, 5, 6 and 7, while the Validating
            ' handler accepts any code from 1 to 7.
            MsgBox("1 - NORMAL" & vbNewLine & vbNewLine _
                       & "3 - CONTINGÊNCIA - SCAN" & vbNewLine & vbNewLine _
                       & "5 - CONTINGÊNCIA - FS DA" & vbNewLine & vbNewLine _
                       & "6 - CONTINGÊNCIA - SVC-AN" & vbNewLine & vbNewLine _
                       & "7 - CONTINGÊNCIA - SVC-RS", MsgBoxStyle.Information, My.Application.Info.Title)

        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_NFe_VisualizarXML_Click(sender As Object, e As System.EventArgs) Handles btn_NFe_VisualizarXML.Click

        Try

            ' Without a numeric code in lbl_Cod the click does nothing. Otherwise that code and
            ' the ed_NFE text are passed to Abrir_XML along with the fixed arguments 1, True and
            ' an empty string.
            If Not IsNumeric(Me.lbl_Cod.Text) Then Exit Sub

            Dim Visualiza As New nfe

            Call Visualiza.Abrir_XML(Me.lbl_Cod.Text, Me.ed_NFE.Text, 1, True, "")

        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Importar_Dados_Click(sender As Object, e As System.EventArgs) Handles btn_Importar_Dados.Click

    End Sub

    ''' <summary>
    ''' ComFocus and SemFocus are called as a pair on entering and leaving the field, both with the
    ''' second argument 1; ComFocus also receives the hint text for the field.
    ''' </summary>
    Private Sub txt_Frete_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Frete.GotFocus
        Call ComFocus(Me.txt_Frete, "Código do Frete.", 1)
    End Sub
    Private Sub txt_Frete_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Frete.LostFocus
        Call SemFocus(Me.txt_Frete, 1)
    End Sub

    Private Sub txt_Frete_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Frete.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The search key is forwarded to the freight search button, exactly as a click would be.
    ''' </summary>
    Private Sub txt_Frete_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Frete.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Frete_Click(sender, e)
            End If
        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Empty text shows the mandatory error and clears the label but does not cancel, so focus can
    ''' still leave a blank field. Only a numeric code with no matching freight row sets e.Cancel
    ''' and keeps focus here.
    ''' </summary>
    Private Sub txt_Frete_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Frete.Validating

        Try

            If Me.txt_Frete.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Frete, "Código do Frete é Obrigatório.")
                Me.lbl_Frete.Text = ""
                Exit Sub
            ElseIf Me.txt_Frete.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' The code is joined into the SQL only after IsNumeric accepts it. Text such as "A1"
            ' goes to the Else branch instead, which clears the label and shows the error without
            ' querying.
            If IsNumeric(txt_Frete.Text) Then

                ' The status text is set first, and DoEvents lets the form repaint it before the
                ' query blocks the UI thread.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Frete."
                Application.DoEvents()

                Dim rst_Geral As New Recordset
                Dim RsT As Recordset = rst_Geral
                Dim Sql As String

                With rst_Geral

                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor makes RecordCount return the real row count rather than
                    ' -1, which the zero test below relies on.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_FRETE " & _
                          "FROM DBO.TBL_FRETES " & _
                          "WHERE CD_FRETE = " & Me.txt_Frete.Text

                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, rst_Geral, Sql)

                    Sql = String.Empty

                    ' Example: for code 99 with no row, the error is shown and focus stays in
                    ' txt_Frete until a valid code is typed or the field is emptied.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Frete, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        ' Only the first row's DS_FRETE is read into the label, and the error
                        ' indicator is cleared.
                        Me.lbl_Frete.Text = .Fields("DS_FRETE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Frete, "")
                    End If

                    .Close()

                End With

                rst_Geral = Nothing
                RsT = Nothing

            Else
                Me.lbl_Frete.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Frete, "Código do Frete é Obrigatório.")
            End If

        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Frete_Click(sender As Object, e As System.EventArgs) Handles btn_Frete.Click
        Try

            ' The "_Frete" suffix gives this lookup a different frm_Nome value from the series
            ' lookup, which sets Me.Name alone; both then open a search form through
            ' Centra_Pesquisa.
            frm_Nome = Me.Name & "_Frete"
            Call Centra_Pesquisa(frm_PesqPadrao, "")

        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_SerieNF_GotFocus(sender As Object, e As System.EventArgs) Handles txt_SerieNF.GotFocus
        Call ComFocus(Me.txt_SerieNF, "Código da Série da NF.", 1)
    End Sub

    Private Sub txt_SerieNF_LostFocus(sender As Object, e As System.EventArgs) Handles txt_SerieNF.LostFocus
        Call SemFocus(Me.txt_SerieNF, 1)
    End Sub

    Private Sub txt_SerieNF_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SerieNF.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SerieNF_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_SerieNF.KeyDown
        Try
            ' The search key is forwarded to the series search button, which runs the whole series
            ' follow-up.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_SerieNF_Click(sender, e)
            End If
        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The series is looked up for the current branch, using Val of ed_Filial so non-numeric branch
    ''' text becomes 0, and for Codigo_Empresa among active rows only. An unknown code cancels
    ''' validation. A found code sets the labels and button states, then runs the same follow-up
    ''' steps as the search button.
    ''' </summary>
    Private Sub txt_SerieNF_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_SerieNF.Validating

        Try

            If Me.txt_SerieNF.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_SerieNF, "Código da Série da NF é Obrigatório.")
                Me.lbl_SerieNF.Text = ""
                Exit Sub
            ElseIf Me.txt_SerieNF.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_SerieNF.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Série Nota Fiscal."
                Application.DoEvents()

                Dim rst_Geral As New Recordset
                Dim RsT As Recordset = rst_Geral
                Dim Sql As String

                With rst_Geral

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' X_DIGITACAO_RETROATIVA and X_PERMITE_DETALHAR_SERVICOS are selected but not
                    ' read in this handler; Verifica_Serie_NF reads them from its own query.
                    Sql = "SELECT CD_SINTEGRA, DS_SERIE, DS_ESPECIE_NF, X_DIGITACAO_RETROATIVA, X_PERMITE_DETALHAR_SERVICOS " & _
                          "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " & _
                          "WHERE CD_SERIE = " & Me.txt_SerieNF.Text & " AND " & _
                                "CD_FILIAL = " & Val(Me.ed_Filial.Text) & " AND " & _
                                "CD_EMPRESA = " & Codigo_Empresa & " AND X_ATIVO = 1"

                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, rst_Geral, Sql)

                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_SerieNF, "Nenhum Registro com este Código")
                        ' With no matching active row, e.Cancel keeps focus in the series field.
                        e.Cancel = True
                    Else

                        ' A null species leaves every electronic-invoice control as it was. Any
                        ' non-null species other than NFE, NFSE and NF/NFE disables them all,
                        ' including txt_Tipo_NFe and its help button.
                        If Not IsDBNull(.Fields("DS_ESPECIE_NF").Value) Then

                            If .Fields("DS_ESPECIE_NF").Value = "NFE" Or _
                               .Fields("DS_ESPECIE_NF").Value = "NFSE" Or _
                               .Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then

                                btn_NFE.Enabled = True
                                btn_NFe_VisualizarXML.Enabled = True
                                btn_Consulta_ReciboNFE.Enabled = True
                                btn_ConsultaNFE.Enabled = True
                                btn_Carta_Correcao_Eletronica.Enabled = True
                                btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = True

                                btn_ConsultaSituacaoNFSe.Enabled = True
                                btn_ConsultaLoteNFSe.Enabled = True

                                txt_Tipo_NFe.Enabled = True
                                btn_Tipo_NFe.Enabled = True

                            Else

                                btn_NFE.Enabled = False
                                btn_NFe_VisualizarXML.Enabled = False
                                btn_Consulta_ReciboNFE.Enabled = False
                                btn_ConsultaNFE.Enabled = False
                                btn_Carta_Correcao_Eletronica.Enabled = False
                                btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = False

                                btn_ConsultaSituacaoNFSe.Enabled = False
                                btn_ConsultaLoteNFSe.Enabled = False

                                txt_Tipo_NFe.Enabled = False
                                btn_Tipo_NFe.Enabled = False

                            End If

                        End If

                        lbl_SerieNF.Text = .Fields("DS_SERIE").Value
                        lbl_Cod_Modelo.Text = .Fields("CD_SINTEGRA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_SerieNF, "")

                        ' Order matters here. Verifica_Serie_NF re-reads the row and resets the
                        ' button states, and only then does Verifica_Personalizacao_NFE switch off
                        ' buttons that no license covers. Calling them the other way round would
                        ' let Verifica_Serie_NF turn those buttons back on.
                        Call Verifica_Serie_NF()

                        If btn_NFE.Enabled = True Then
                            Call Verifica_Personalizacao_NFE()
                        End If

                        ' When txt_Tipo_NFe is disabled, a TAB keystroke is queued to move focus
                        ' onward; when it is enabled, no key is sent.
                        If txt_Tipo_NFe.Enabled = False Then
                            SendKeys.Send("{TAB}")
                        End If

                    End If

                    .Close()

                End With

                rst_Geral = Nothing
                RsT = Nothing

            Else
                lbl_SerieNF.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_SerieNF, "Código da Série da NF é Obrigatório.")
            End If

        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the branch-series search, then repeats the Validating follow-up on whatever
    ''' txt_SerieNF holds when Centra_Pesquisa returns. That follow-up is the series check, the
    ''' license step when btn_NFE is on, and the TAB when the type field is off. This path does not
    ''' set lbl_SerieNF or lbl_Cod_Modelo itself.
    ''' </summary>
    Private Sub btn_SerieNF_Click(sender As Object, e As System.EventArgs) Handles btn_SerieNF.Click
        Try

            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFilial_Serie_NF, "frm_Filial_Serie_NF")

            Call Verifica_Serie_NF()

            If btn_NFE.Enabled = True Then
                Call Verifica_Personalizacao_NFE()
            End If

            If txt_Tipo_NFe.Enabled = False Then
                SendKeys.Send("{TAB}")
            End If

        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' btn_NFE starts disabled and ends enabled if either X_Nfe_Licenca or X_Nfse_Licenca is
    ''' exactly the text "True". Example: with NF-e "False" and NFS-e "True", btn_NFE and the two
    ''' NFS-e query buttons end on, while the XML, receipt, query, correction-letter and FTP buttons
    ''' end off. Callers run this only while btn_NFE is on, and txt_Tipo_NFe is never touched here.
    ''' </summary>
    Private Sub Verifica_Personalizacao_NFE()

        Try

            btn_NFE.Enabled = False

            If X_Nfe_Licenca <> "True" Then

                btn_NFe_VisualizarXML.Enabled = False
                btn_Consulta_ReciboNFE.Enabled = False
                btn_ConsultaNFE.Enabled = False
                btn_Carta_Correcao_Eletronica.Enabled = False
                btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = False

            Else

                btn_NFE.Enabled = True
                btn_NFe_VisualizarXML.Enabled = True
                btn_Consulta_ReciboNFE.Enabled = True
                btn_ConsultaNFE.Enabled = True
                btn_Carta_Correcao_Eletronica.Enabled = True
                btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = True

            End If

            If X_Nfse_Licenca <> "True" Then

                btn_ConsultaSituacaoNFSe.Enabled = False
                btn_ConsultaLoteNFSe.Enabled = False

            Else

                ' An NFS-e license alone is enough to turn btn_NFE back on, even when the NF-e
                ' branch above left it off.
                btn_NFE.Enabled = True
                btn_ConsultaSituacaoNFSe.Enabled = True
                btn_ConsultaLoteNFSe.Enabled = True

            End If

        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the active series row for the branch and company and derives shared state from it.
    ''' With non-numeric series text, both species flags become False and nothing else changes.
    ''' </summary>
    Private Sub Verifica_Serie_NF()

        Try

            If Not IsNumeric(txt_SerieNF.Text) Then
                X_Serie_NFSE = False
                X_Serie_NFS = False

                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Série NF."
            Application.DoEvents()

            Dim rst_Geral As New Recordset
            Dim RsT As Recordset = rst_Geral
            Dim Sql As String

            With rst_Geral

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT DS_ESPECIE_NF, CD_SERIE_ENVIAR_DADOS_NFSE, X_DIGITACAO_RETROATIVA, X_PERMITE_DETALHAR_SERVICOS " & _
                      "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " & _
                      "WHERE CD_SERIE = " & Me.txt_SerieNF.Text & " AND " & _
                            "CD_FILIAL = " & Val(Me.ed_Filial.Text) & " AND " & _
                            "CD_EMPRESA = " & Codigo_Empresa & " AND X_ATIVO = 1"

                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, rst_Geral, Sql)

                Sql = String.Empty

                If .RecordCount > 0 Then

                    ' A null or non-numeric CD_SERIE_ENVIAR_DADOS_NFSE becomes 0, since IsNumeric
                    ' returns False for DBNull.
                    If IsNumeric(.Fields("CD_SERIE_ENVIAR_DADOS_NFSE").Value) Then
                        Cod_Serie_Enviar_Dados_NFSE = .Fields("CD_SERIE_ENVIAR_DADOS_NFSE").Value
                    Else
                        Cod_Serie_Enviar_Dados_NFSE = 0
                    End If

                    X_Digitacao_Retroativa = .Fields("X_DIGITACAO_RETROATIVA").Value

                    Me.ed_Status.Text = Me.ed_Status.Text

                    ' Retroactive entry opens ed_Documento and ed_NFE for typing, with the normal
                    ' window colour, and moves focus to ed_Documento. Otherwise both fields are
                    ' disabled and shown in ButtonFace colour.
                    If X_Digitacao_Retroativa = True Then

                        Me.ed_Documento.Enabled = True
                        Me.ed_Documento.BackColor = System.Drawing.SystemColors.Window

                        Me.ed_NFE.Enabled = True
                        Me.ed_NFE.BackColor = System.Drawing.SystemColors.Window

                        Me.ed_Documento.Focus()

                    Else

                        ' TAB is sent only if ed_Documento was enabled before this call, that is
                        ' when switching from a retroactive series to a non-retroactive one.
                        If Me.ed_Documento.Enabled = True Then
                            SendKeys.Send("{TAB}")
                        End If

                        Me.ed_Documento.Enabled = False
                        Me.ed_Documento.BackColor = System.Drawing.SystemColors.ButtonFace

                        Me.ed_NFE.Enabled = False
                        Me.ed_NFE.BackColor = System.Drawing.SystemColors.ButtonFace

                    End If

                    ' The two flags never both end True: "NFSE" sets X_Serie_NFSE, "NFS" sets
                    ' X_Serie_NFS, and null or any other species clears them.
                    If Not IsDBNull(.Fields("DS_ESPECIE_NF").Value) Then
                        If .Fields("DS_ESPECIE_NF").Value = "NFSE" Then
                            X_Serie_NFSE = True
                        Else
                            X_Serie_NFSE = False
                        End If

                    Else
                        X_Serie_NFSE = False
                    End If

                    If Not IsDBNull(.Fields("DS_ESPECIE_NF").Value) Then
                        If .Fields("DS_ESPECIE_NF").Value = "NFS" Then
                            X_Serie_NFS = True
                        Else
                            X_Serie_NFS = False
                        End If

                    Else
                        X_Serie_NFS = False
                    End If

                    If Not IsDBNull(.Fields("DS_ESPECIE_NF").Value) Then

                        ' "NF/NFE" is in both lists, so it enables btn_Nota and the electronic
                        ' controls together. Example: "NFS" enables btn_Nota, disables every
                        ' electronic control and sets X_Serie_NFS. "NFE" disables btn_Nota,
                        ' enables the electronic controls and leaves both flags False.
                        If .Fields("DS_ESPECIE_NF").Value = "NF" Or _
                           .Fields("DS_ESPECIE_NF").Value = "NFS" Or _
                           .Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then
                            btn_Nota.Enabled = True
                        Else
                            btn_Nota.Enabled = False
                        End If

                        If .Fields("DS_ESPECIE_NF").Value = "NFE" Or _
                           .Fields("DS_ESPECIE_NF").Value = "NFSE" Or _
                           .Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then

                            btn_NFE.Enabled = True
                            btn_NFe_VisualizarXML.Enabled = True
                            btn_Consulta_ReciboNFE.Enabled = True
                            btn_ConsultaNFE.Enabled = True
                            btn_Carta_Correcao_Eletronica.Enabled = True
                            btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = True

                            btn_ConsultaSituacaoNFSe.Enabled = True
                            btn_ConsultaLoteNFSe.Enabled = True


                            txt_Tipo_NFe.Enabled = True
                            btn_Tipo_NFe.Enabled = True

                        Else

                            btn_NFE.Enabled = False
                            btn_NFe_VisualizarXML.Enabled = False
                            btn_Consulta_ReciboNFE.Enabled = False
                            btn_ConsultaNFE.Enabled = False
                            btn_Carta_Correcao_Eletronica.Enabled = False
                            btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = False

                            btn_ConsultaSituacaoNFSe.Enabled = False
                            btn_ConsultaLoteNFSe.Enabled = False

                            txt_Tipo_NFe.Enabled = False
                            btn_Tipo_NFe.Enabled = False

                        End If

                    Else

                        ' With a null species, btn_Nota is enabled and the electronic controls
                        ' keep their current state.
                        btn_Nota.Enabled = True

                    End If

                    ' The shared flag is copied straight from the row and directly drives
                    ' btn_Detalhamento_Servicos.
                    X_Permite_Detalhar_Servicos = .Fields("X_PERMITE_DETALHAR_SERVICOS").Value
                    If X_Permite_Detalhar_Servicos = False Then
                        btn_Detalhamento_Servicos.Enabled = False
                    Else
                        btn_Detalhamento_Servicos.Enabled = True
                    End If

                Else

                    ' With no active row for this series, branch and company, btn_Nota is enabled
                    ' and both flags are cleared. Retroactive entry, Cod_Serie_Enviar_Dados_NFSE,
                    ' the service detail button and the electronic controls keep their previous
                    ' state.
                    btn_Nota.Enabled = True
                    X_Serie_NFSE = False
                    X_Serie_NFS = False

                End If

                .Close()

            End With

            rst_Geral = Nothing
            RsT = Nothing

        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_ImprimirEtiquetaNF_Click(sender As Object, e As System.EventArgs) Handles btn_ImprimirEtiquetaNF.Click
        ' The label report runs only when Val of ed_Status is 2. Any other status, including empty
        ' text (Val gives 0), does nothing and shows no message.
        If Val(ed_Status.Text) = 2 Then
            Call Relatorio_Etiqueta(False)
        End If
    End Sub

    Private Sub btn_ImprimirEtiquetaMateriais_Click(sender As Object, e As System.EventArgs) Handles btn_ImprimirEtiquetaMateriais.Click

    End Sub

    ''' <summary>
    ''' Same ComFocus and SemFocus pairing as the code fields, with the hint for the FOB freight
    ''' value.
    ''' </summary>
    Private Sub txt_VlFrete_FOB_GotFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_FOB.GotFocus
        Call ComFocus(Me.txt_VlFrete_FOB, "Valor do Frete FOB.", 1)
    End Sub

    ''' <summary>
    ''' NumerosD receives the key code plus the text of Me.ActiveControl, so the filter can take the
    ''' text already entered into account, not only the new character.
    ''' </summary>
    Private Sub txt_VlFrete_FOB_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlFrete_FOB.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlFrete_FOB_LostFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_FOB.LostFocus
        Call SemFocus(Me.txt_VlFrete_FOB, 1)
    End Sub

    ''' <summary>
    ''' Formata_Campos is called with no arguments and e.Cancel is never set, so focus always moves
    ''' on from this field.
    ''' </summary>
    Private Sub txt_VlFrete_FOB_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlFrete_FOB.Validating
        Call Formata_Campos()
    End Sub

    Private Sub btn_Ajustar_Click(sender As Object, e As EventArgs) Handles btn_Ajustar.Click

    End Sub

End Class
