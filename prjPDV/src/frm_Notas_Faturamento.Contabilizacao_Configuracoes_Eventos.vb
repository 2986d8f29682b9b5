' Handles several tasks for the billing-note form, most of them keyed on the note code in lbl_Cod.
' It posts accounting entries for the note and for the receivable settlements tied to it, rebuilds
' the note's message rows, copies delivery-control rows, and loads branch and company settings
' into form-level variables. It also handles focus, keystroke filtering and validation for the
' vehicle, volume, weight, exit-date and exit-time boxes. Database work runs as SQL text on the
' shared connection ConexaoBd.CnBanco, and progress is written to frm_Principal.st_Status with
' DoEvents so the text is drawn before each blocking call. X_Gera_Creditos is set by
' Carrega_Configuracoes_Filial and read by Gera_Controle_Entrega, so the settings load has to run
' first for that flag to reflect the branch. Failures are passed to Procedures.Trata_Erros with
' the method name appended and are not rethrown to callers.
Imports ADODB

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Posts the accounting entry for the note itself, either through the Contabilizacao class or
    ''' through the stored procedure SP_CONTABIL_CONTABILIZAR, depending on whether an accounting
    ''' table code has been entered.
    ''' </summary>
    Private Sub Gera_Contabilizacao()
        Try
            Dim Comando As ADODB.Command
            Dim CmdText As String

            ' The note code, branch and payment form must all be numeric, because the first two
            ' are spliced into the procedure call. Any failed guard returns silently and leaves
            ' the status bar unchanged.
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            If IsNumeric(Me.ed_Filial.Text) = False Then
                Exit Sub
            End If

            If IsNumeric(Me.txt_FrPagto.Text) = False Then
                Exit Sub
            End If

            ' The global X_Contabilizar switch turns all posting off; Gera_Contabilizacao_Baixas
            ' checks the same switch.
            If Variaveis.X_Contabilizar = False Then
                Exit Sub
            End If

            ' A numeric txt_TabelaContabil selects in-process posting with Lancamento set to the
            ' note code and Origem set to 1. Any other text, including an empty box, falls through
            ' to the stored procedure.
            If IsNumeric(Me.txt_TabelaContabil.Text) Then
                Dim cContabil As Contabilizacao = New Contabilizacao With {
                    .Lancamento = CInt(lbl_Cod.Text),
                    .Origem = 1
                }
                cContabil.Processa_Lancamento()

            Else
                ' The "please wait" text is shown only on the stored-procedure path. The class
                ' path goes straight to the success text.
                frm_Principal.st_Status.Text = "Aguarde... Gerando Contabilização do Lançamento."
                System.Windows.Forms.Application.DoEvents()

                ' Sends the note code, the literal 1, the branch from ed_Filial, then 1 and 1. For
                ' example, note 1500 on branch 3 builds "SP_CONTABIL_CONTABILIZAR 1500, 1,3, 1,
                ' 1".
                ConexaoBd.CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & lbl_Cod.Text & ", 1," & ed_Filial.Text & ", 1, 1")

            End If

            ' Reached after either branch. If an exception is thrown, this line is skipped and the
            ' earlier status text stays visible.
            frm_Principal.st_Status.Text = "Contabilização Efetuada Com Sucesso."

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Posts one accounting entry for each settlement recorded against the receivable titles
    ''' generated by this note, calling SP_CONTABIL_CONTABILIZAR once per row.
    ''' </summary>
    Private Sub Gera_Contabilizacao_Baixas()
        Try
            Dim Recordset As ADODB.Recordset
            Dim Comando As ADODB.Command
            Dim CmdText As String = String.Empty

            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            ' Uses the same global switch as Gera_Contabilizacao, but needs only the note code to
            ' be numeric, because the branch comes from each title row.
            If Variaveis.X_Contabilizar = False Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Contabilização Baixas Contas a Receber."
            System.Windows.Forms.Application.DoEvents()

            Recordset = New ADODB.Recordset
            With Recordset
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Joins titles to their settlements on CD_LANCAMENTO, so one title settled in
                ' three payments returns three rows. CD_FILIAL is taken from the title, not from
                ' ed_Filial.
                CmdText = "SELECT dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS.CD_ITEM, dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS.NR_PARCELA, dbo.TBL_FINANCEIRO_TITULOS_ARECEBER.CD_NOTA_FATURAMENTO, dbo.TBL_FINANCEIRO_TITULOS_ARECEBER.CD_FILIAL FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER INNER JOIN dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS ON dbo.TBL_FINANCEIRO_TITULOS_ARECEBER.CD_LANCAMENTO = dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS.CD_LANCAMENTO WHERE dbo.TBL_FINANCEIRO_TITULOS_ARECEBER.CD_NOTA_FATURAMENTO = " & lbl_Cod.Text
                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Recordset, CmdText)
                CmdText = String.Empty

                frm_Principal.st_Status.Text = "Gerando Contabilização Baixa do Contas a Receber."
                System.Windows.Forms.Application.DoEvents()

                ' If a procedure call fails partway through, the inner handler closes the
                ' recordset and rethrows so the outer Catch reports it. Settlements posted before
                ' the failure are not undone here.
                Try
                While .EOF = False

                    ' Sends the note, the literal 6, the title's branch, the installment and the
                    ' settlement item. For example, note 1500, branch 3, installment 2, item 7
                    ' builds "SP_CONTABIL_CONTABILIZAR 1500, 6, 3, 2, 7".
                    ConexaoBd.CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & .Fields("CD_NOTA_FATURAMENTO").Value & ", 6, " & .Fields("CD_FILIAL").Value & ", " & .Fields("NR_PARCELA").Value & ", " & .Fields("CD_ITEM").Value)

                    .MoveNext()
                End While
                Catch
                    .Close()
                    Throw
                End Try

                ' Also reached when the note has no settlements. The loop then does not run, and
                ' only the status text and Close take effect.
                frm_Principal.st_Status.Text = "Pronto.."
                .Close()

            End With
            Recordset = Nothing

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the note's delivery lines from the view SEL_GERA_CONTROLE_ENTREGA_NOTA_FATURAMENTO
    ''' into TBL_CONTROLE_ENTREGAS, but only when the branch settings enabled delivery control.
    ''' </summary>
    Private Sub Gera_Controle_Entrega()
        Try
            Dim Comando As ADODB.Command
            Dim CmdText As String

            ' X_Gera_Creditos is filled by Carrega_Configuracoes_Filial from
            ' X_USA_CONTROLE_ENTREGA, so it keeps whatever value it held before that load ran.
            If X_Gera_Creditos = True Then
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Controle de Entrega."
                System.Windows.Forms.Application.DoEvents()

                ' The columns are mapped by position: CD_CLIENTE goes to CD_ENTIDADE, DS_CME to
                ' DS_HISTORICO, NR_QUANTIDADE to NR_QUANTIDADE_VENDIDA and the view's
                ' CD_LANCAMENTO to CD_NOTA_FATURAMENTO. The current user's code fills both user
                ' columns.
                ConexaoBd.CnBanco.Execute("INSERT INTO dbo.TBL_CONTROLE_ENTREGAS(CD_ENTIDADE, CD_EMPRESA, CD_FILIAL, CD_MATERIAL,     CD_USUARIO,             CD_USUARIOAT,        DS_ORIGEM, DS_HISTORICO, CD_TRANSPORTADOR, DT_LANCAMENTO, NR_DOCUMENTO, NR_QUANTIDADE_CREDITO, VL_LANCAMENTO, NR_QUANTIDADE_VENDIDA, CD_NOTA_FATURAMENTO) SELECT			                       CD_CLIENTE,  CD_EMPRESA, CD_FILIAL, CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & "  ,DS_ORIGEM, DS_CME,       CD_TRANSPORTADOR, DT_LANCAMENTO, NR_DOCUMENTO, NR_QUANTIDADE_CREDITO, VL_LANCAMENTO, NR_QUANTIDADE,         CD_LANCAMENTO       FROM DBO.SEL_GERA_CONTROLE_ENTREGA_NOTA_FATURAMENTO WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                frm_Principal.st_Status.Text = "Controle de Entrega Gerado com Sucesso."
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the message rows of the note from the product and service message views. The
    ''' delete-then-insert order lets the rebuild be rerun for the same note.
    ''' </summary>
    Private Sub Gera_Mensagens()
        Try
            Dim Comando As ADODB.Command
            Dim CmdText As String

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabela Temporária - Mensagens."
            System.Windows.Forms.Application.DoEvents()

            ' Removing the note's existing rows first means a rerun replaces its messages instead
            ' of adding a second copy.
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

            frm_Principal.st_Status.Text = "Aguarde... Gerando Mensagens."
            System.Windows.Forms.Application.DoEvents()

            ' UNION, unlike UNION ALL, drops rows that are identical in all three columns. A
            ' message returned by both the product view and the service view is therefore stored
            ' once.
            ConexaoBd.CnBanco.Execute("INSERT INTO dbo.TBL_NOTAS_FATURAMENTO_MENSAGENS(CD_LANCAMENTO, CD_MENSAGEM, DS_MENSAGEM) SELECT			                                 CD_LANCAMENTO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_GERA_NOTAS_FATURAMENTO_MENSAGENS          WHERE CD_LANCAMENTO = " & lbl_Cod.Text & " UNION SELECT			                                 CD_LANCAMENTO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_GERA_NOTAS_FATURAMENTO_MENSAGENS_SERVICOS WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

            frm_Principal.st_Status.Text = "Mensagens Geradas com Sucesso."

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reposts the note entry and then its settlement entries. Each routine checks its own guards
    ''' and catches its own errors, so a failure in the first does not stop the second from running.
    ''' </summary>
    Private Sub btn_Refaz_Contabilizacao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Refaz_Contabilizacao.Click
        Call Gera_Contabilizacao()
        Call Gera_Contabilizacao_Baixas()
    End Sub

    Private Sub btn_Boleto_Click(sender As Object, e As EventArgs) Handles btn_Boleto.Click
    End Sub
    ''' <summary>
    ''' Reads the row for Codigo_Filial and Codigo_Empresa from TBL_EMPRESAS_FILIAIS into form-level
    ''' settings used by delivery control, DANFE layout, NFS-e and the exit date/time.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()
        Try
            Dim Recordset As ADODB.Recordset
            Dim CmdText As String = String.Empty

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações da Filial."
            System.Windows.Forms.Application.DoEvents()

            Recordset = New ADODB.Recordset
            With Recordset
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                CmdText = "SELECT DS_URL_ARMAZENAMENTO_XML, X_DANFE_PAI_RET, X_USA_CONTROLE_ENTREGA, DS_SOFTWARE_NFSE, X_DATA_HORA_SAIDA_NF FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa
                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Recordset, CmdText)
                CmdText = String.Empty

                ' When the branch has no row, all five settings keep their previous values.
                If .RecordCount > 0 Then

                    If .Fields("X_USA_CONTROLE_ENTREGA").Value = False Then
                        X_Gera_Creditos = False
                    Else
                        X_Gera_Creditos = True
                    End If

                    ' Turns the bit into the integer 0 or 1 held by X_Gera_Danfe_Paisagem_Retrato.
                    If .Fields("X_DANFE_PAI_RET").Value = False Then
                        X_Gera_Danfe_Paisagem_Retrato = 0
                    Else
                        X_Gera_Danfe_Paisagem_Retrato = 1
                    End If

                    ' A null software name becomes an empty string, so later string comparisons
                    ' never see DBNull.
                    If IsDBNull(.Fields("DS_SOFTWARE_NFSE").Value) = False Then
                        Ds_Software_NFSE = .Fields("DS_SOFTWARE_NFSE").Value
                    Else
                        Ds_Software_NFSE = ""
                    End If

                    If .Fields("X_DATA_HORA_SAIDA_NF").Value = False Then
                        X_Data_Hora_Saida_NF = False
                    Else
                        X_Data_Hora_Saida_NF = True
                    End If
                    ' A null storage address is replaced by a fixed default address, so
                    ' Ds_URL_Armazena_XML always holds a value after a found row.
                    If IsDBNull(.Fields("DS_URL_ARMAZENAMENTO_XML").Value) = False Then
                        Ds_URL_Armazena_XML = .Fields("DS_URL_ARMAZENAMENTO_XML").Value
                    Else
                        Ds_URL_Armazena_XML = "http://armazenamento.example/nArmazenaXML"
                    End If
                End If
                .Close()
            End With
            Recordset = Nothing

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the company type for Codigo_Empresa into Cod_Tipo_Empresa.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Empresa()
        Try
            Dim Recordset As ADODB.Recordset
            Dim CmdText As String = String.Empty

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações da Empresa."
            System.Windows.Forms.Application.DoEvents()

            Recordset = New ADODB.Recordset
            With Recordset
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                CmdText = "SELECT CD_MODELO, NR_TIPO_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa
                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Recordset, CmdText)
                CmdText = String.Empty

                ' The field is read without checking RecordCount. With no matching company, this
                ' read fails, the Catch reports it, and Cod_Tipo_Empresa keeps its prior value.
                Me.Cod_Tipo_Empresa = .Fields("NR_TIPO_EMPRESA").Value

                .Close()
            End With
            Recordset = Nothing

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the prompt text through Procedures.ComFocus with mode 1. The matching LostFocus
    ''' handler undoes this through SemFocus.
    ''' </summary>
    Private Sub txt_Veiculo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Veiculo.GotFocus
        Call Procedures.ComFocus(txt_Veiculo, "Código do Veículo.", 1)
    End Sub
    Private Sub txt_Veiculo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Veiculo.LostFocus
        Call Procedures.SemFocus(txt_Veiculo, 1)
    End Sub
    Private Sub txt_Veiculo_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Veiculo.KeyPress
        ' Each keystroke's character code goes through Funcoes.Numeros, and the typed key is
        ' replaced with whatever code is returned.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Veiculo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Veiculo.KeyDown
        Try

            ' Pressing the key stored in Variaveis.Cd_Campo_Pesq opens the same vehicle search as
            ' the button.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Veiculo_Click(sender, e)
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Checks that the typed vehicle exists, is active and belongs to the carrier entered, then
    ''' shows its description in lbl_Veiculo.
    ''' </summary>
    Private Sub txt_Veiculo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Veiculo.Validating
        Try
            Dim Recordset As ADODB.Recordset
            Dim CmdText As String = String.Empty

            ' When the box holds the text in Variaveis.txt_DescCampo, it is treated as unfilled
            ' and the lookup is skipped.
            If txt_Veiculo.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            ' A vehicle is looked up only within a carrier. Without a numeric carrier, the vehicle
            ' is cleared and the field is left without cancelling validation.
            If Not IsNumeric(txt_Transportador.Text) Then
                MsgBox("O Transportador deve ser Informado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_Veiculo.Text = ""
                lbl_Veiculo.Text = ""
                Exit Sub
            End If

            If IsNumeric(txt_Veiculo.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Veículo."
                System.Windows.Forms.Application.DoEvents()

                Recordset = New ADODB.Recordset
                With Recordset
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Requires the vehicle code, the carrier and X_ATIVO = 1 to all match. An
                    ' inactive vehicle, or one owned by another carrier, is reported the same as
                    ' an unknown code.
                    CmdText = "SELECT DS_VEICULO FROM DBO.TBL_ENTIDADES_VEICULOS WHERE CD_VEICULO = " & txt_Veiculo.Text & " AND (CD_TRANSPORTADOR = " & txt_Transportador.Text & ") AND (X_ATIVO = 1)"
                    Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Recordset, CmdText)
                    CmdText = String.Empty

                    ' Setting Cancel keeps focus in the vehicle box until a valid code is entered
                    ' or the box is cleared.
                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        lbl_Veiculo.Text = .Fields("DS_VEICULO").Value
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "")
                    End If
                    .Close()
                End With
                Recordset = Nothing
            Else
                lbl_Veiculo.Text = ""
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "")
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the carrier-vehicle search only after a carrier is entered, and stores this form's
    ''' name in Variaveis.frm_Nome before showing it.
    ''' </summary>
    Private Sub btn_Veiculo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Veiculo.Click
        Try
            If Not IsNumeric(txt_Transportador.Text) Then
                MsgBox("O Transportador deve ser Informado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Variaveis.frm_Nome = Me.Name
            Call Procedures.Centra_Pesquisa(frm_PesqTransportador_Veiculos, "frm_Transportador_Veiculos")

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_QtdeVolumes_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_QtdeVolumes.GotFocus
        Call Procedures.ComFocus(txt_QtdeVolumes, "Quantidade de Volumes.", 0)
    End Sub
    Private Sub txt_QtdeVolumes_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_QtdeVolumes.KeyPress
        ' Unlike Numeros, NumerosD also receives the text already in the active control along with
        ' the key code.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_QtdeVolumes_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_QtdeVolumes.LostFocus
        Call Procedures.SemFocus(txt_QtdeVolumes, 1)
    End Sub
    Private Sub txt_QtdeVolumes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_QtdeVolumes.Validating
        ' Each of the volume and weight boxes calls Formata_Campos when it is validated.
        Formata_Campos()
    End Sub
    Private Sub txt_NrPeso_Liquido_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NrPeso_Liquido.GotFocus
        Call Procedures.ComFocus(txt_NrPeso_Liquido, "Peso Liquido.", 0)
    End Sub
    Private Sub txt_NrPeso_Liquido_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrPeso_Liquido.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_NrPeso_Liquido_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NrPeso_Liquido.LostFocus
        Call Procedures.SemFocus(txt_NrPeso_Liquido, 1)
    End Sub
    Private Sub txt_NrPeso_Liquido_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrPeso_Liquido.Validating
        Formata_Campos()
    End Sub
    Private Sub txt_NrPeso_Bruto_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NrPeso_Bruto.GotFocus
        Call Procedures.ComFocus(txt_NrPeso_Bruto, "Peso Bruto.", 0)
    End Sub
    Private Sub txt_NrPeso_Bruto_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrPeso_Bruto.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_NrPeso_Bruto_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NrPeso_Bruto.LostFocus
        Call Procedures.SemFocus(txt_NrPeso_Bruto, 1)
    End Sub
    Private Sub txt_NrPeso_Bruto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrPeso_Bruto.Validating
        Formata_Campos()
    End Sub
    Private Sub btn_Receituario_Click(sender As System.Object, e As System.EventArgs) Handles btn_Receituario.Click
    End Sub
    ''' <summary>
    ''' Opening the document import requires a saved note, and records this form in
    ''' Variaveis.frm_Chamou before the detail window is centred.
    ''' </summary>
    Private Sub btn_Importar_Doc_Click(sender As System.Object, e As System.EventArgs) Handles btn_Importar_Doc.Click
        If IsNumeric(lbl_Cod.Text) = False Then
            Exit Sub
        End If

        Variaveis.frm_Chamou = Me.Name
        Call Procedures.Centra_Detalhamento(frm_Importar_Arquivos, 0)
    End Sub
    Private Sub txt_DtSaida_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_DtSaida.GotFocus
        Call Procedures.ComFocus(txt_DtSaida, "Data de Saída.", 0)
    End Sub
    Private Sub txt_DtSaida_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_DtSaida.LostFocus
        Call Procedures.SemFocus(txt_DtSaida, 1)
    End Sub
    Private Sub txt_DtSaida_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtSaida.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Validates the exit date format and, unless retroactive entry is allowed, rejects an exit
    ''' date that comes before the emission date.
    ''' </summary>
    Private Sub txt_DtSaida_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtSaida.Validating
        Try
            If Trim(txt_DtSaida.Text) <> "" Then
                ' Funcoes.Format_Data receives the box itself along with its text. A false result
                ' cancels validation and keeps focus in the box.
                If Not CBool(Funcoes.Format_Data(Me.txt_DtSaida, Me.txt_DtSaida.Text)) Then
                    e.Cancel = True
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtSaida, "")
                End If

                ' With X_Digitacao_Retroativa off, an exit date one day before the emission date
                ' sets the error message and cancels. An equal date passes. The comparison runs
                ' only when the text parses as a date.
                If X_Digitacao_Retroativa = False Then
                    If IsDate(txt_DtSaida.Text) Then
                        If CDate(txt_DtSaida.Text) < CDate(txt_DtEmissao.Text) Then
                            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtSaida, "A Data de Saída não pode ser Inferior a Data de Emissão.")
                            e.Cancel = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Hora_Saida_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Hora_Saida.GotFocus
        Call Procedures.ComFocus(txt_Hora_Saida, "Hora de Saida.", 0)
    End Sub
    Private Sub txt_Hora_Saida_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Hora_Saida.LostFocus
        Call Procedures.SemFocus(txt_Hora_Saida, 1)
    End Sub
    Private Sub txt_Hora_Saida_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Hora_Saida.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' An empty time is accepted. Otherwise Funcoes.Format_Hora must return true, or focus stays in
    ''' the box.
    ''' </summary>
    Private Sub txt_Hora_Saida_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Hora_Saida.Validating
        Try
            If Trim(txt_Hora_Saida.Text) <> "" Then
                If Not Funcoes.Format_Hora(Me.txt_Hora_Saida, Me.txt_Hora_Saida.Text) Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Notes in an NFS-e series print the RPS report. All others print the DANFE, with False passed
    ''' to Relatorio_Danfe.
    ''' </summary>
    Private Sub btn_VisualizarDanfe_Click(sender As System.Object, e As System.EventArgs) Handles btn_VisualizarDanfe.Click
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            If X_Serie_NFSE = True Then
                Call Relatorio_RPS()
            Else
                Call Relatorio_Danfe(False)
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Requires a saved note before calling Relatorio with 0.
    ''' </summary>
    Private Sub btn_VisualizarNF_Click(sender As System.Object, e As System.EventArgs) Handles btn_VisualizarNF.Click
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            Call Relatorio(0)

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the cost breakdown for a saved note, recording this form in Variaveis.frm_Chamou
    ''' first, as the document import button does.
    ''' </summary>
    Private Sub btn_Custos_Click(sender As Object, e As EventArgs) Handles btn_Custos.Click
        If IsNumeric(lbl_Cod.Text) = False Then
            Exit Sub
        End If

        Variaveis.frm_Chamou = Me.Name
        Call Procedures.Centra_Detalhamento(frm_Custos_Desdobramentos, 0)
    End Sub
    ''' <summary>
    ''' Uses the same ComFocus mode 1 as the vehicle box, paired with SemFocus when focus leaves.
    ''' </summary>
    Private Sub txt_Tipo_NFe_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Tipo_NFe.GotFocus
        Call Procedures.ComFocus(txt_Tipo_NFe, "Código do Tipo de NF-e.", 1)
    End Sub
    Private Sub txt_Tipo_NFe_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Tipo_NFe.LostFocus
        Call Procedures.SemFocus(txt_Tipo_NFe, 1)
    End Sub
End Class
