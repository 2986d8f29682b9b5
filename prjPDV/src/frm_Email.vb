' Builds and sends an email with document attachments for whichever screen opened it, chosen by
' the shared value Variaveis.frm_Chamou. On Load, FormLoad resolves the email service through
' Ninject and reads the trade-name settings. For NF-e screens it loads an HTML template from the
' assembly's resources and fills its placeholders. It then sets the caption, subject and message
' and gathers attachment paths into lst_Anexos. On Shown, Get_Email_Usuario reads the user's
' sender, password and default texts, an optional per-company email configuration, and the
' recipient address for the open document. Pressing Enviar runs Executar_Envio_Email, which
' validates and calls Envia_EmailNFE to send one message per recipient and log the result through
' Grava_Historico_Email; the SMTP fields filled by the lookups are shared state, so Load and Shown
' must run before sending.
Imports System.IO
Imports System.Reflection
Imports ADODB
Imports TalneTix.Negocios
Imports TalneTix.Negocios.Dtos
Imports TalneTix.Negocios.Interfaces
Imports System.Threading.Tasks
Imports Ninject
Public Class frm_Email

    Public Cont As String = 0
    ''' <summary>
    ''' Compared with 0 after a fully successful send. Only while it stays 0 may the form close
    ''' itself, and then only when X_Fechar_Email is set. A caller that assigns any other value
    ''' keeps the form open after sending.
    ''' </summary>
    Public Controle_Envio_Mutiplo As String = 0
    ''' <summary>
    ''' When the caller sets this before the form is shown, Get_Email_Usuario uses it as the subject
    ''' instead of the user's DS_TITULO_PADRAO.
    ''' </summary>
    Public txt_AssuntoBoleto As String = ""

    ''' <summary>
    ''' SMTP host handed to Envia_EmailNFE as email.Host. For the six NF-e document screens it can
    ''' come from TBL_CONFIGURACOES_EMAIL in Get_Email_Usuario. Otherwise it is filled from the
    ''' user's row by Get_Configuracao_Email when ValidaPortaEmail finds no port.
    ''' </summary>
    Private Ds_Smtp As string
    ''' <summary>
    ''' Password sent to the SMTP service. A configuration row takes priority; the user's
    ''' DS_EMAIL_SENHA fills it only while it is still blank.
    ''' </summary>
    Private Ds_Senha As string
    ''' <summary>
    ''' Starts at 0, which ValidaPortaEmail reads as "no SMTP settings loaded yet" and answers with
    ''' the user-level lookup in Get_Configuracao_Email.
    ''' </summary>
    Private Nr_Porta As integer
    Private X_SSL As boolean
    ''' <summary>
    ''' Read from the user's X_FECHAR_EMAIL; when True, a fully successful send closes the form,
    ''' subject to Controle_Envio_Mutiplo.
    ''' </summary>
    Private X_Fechar_Email As boolean

    ''' <summary>
    ''' SMTP login name passed as email.UsuarioSMTP. It comes from the configuration row, or else
    ''' from TBL_USUARIOS at send time. When blank, Envia_EmailNFE falls back to the sender address.
    ''' </summary>
    Private Ds_Conta_Email As String = ""
    ''' <summary>
    ''' Set only when a configuration row supplied a sender address. It stops Envia_EmailNFE from
    ''' replacing the account name from that row with the user's own account name.
    ''' </summary>
    Private X_Email_Padrao_NFe As Boolean = False
    ''' <summary>
    ''' Outcome of the last Envia_EmailNFE run, stored by Grava_Historico_Email as 1 or 0 in
    ''' X_ENVIADO_SUCESSO.
    ''' </summary>
    Private X_Email_Enviado_Sucesso As Boolean = False
    ''' <summary>
    ''' HTML template for NF-e screens with bracketed placeholders. When it is non-blank, CorpoEmail
    ''' inserts the typed message into it. When it is blank, the body is sent as plain text with a
    ''' signature.
    ''' </summary>
    Private Texto_Email As String = ""

    ''' <summary>
    ''' Read at load from X_ENVIAR_EMAIL_NOTAS_FATURAMENTO in the system defaults table.
    ''' </summary>
    Private X_Enviar_Email_Automaticamente as Boolean = False    
    ''' <summary>
    ''' When True, the company trade name replaces the main window's company text in the [EMPRESA]
    ''' placeholder and in the default messages, provided a trade name was found.
    ''' </summary>
    Private X_Enviar_Nome_Fantasia_Email_Nota_Fiscal as Boolean = False
    ''' <summary>
    ''' DS_FANTASIA of the entity linked to the current company. It stays blank when the option is
    ''' off or the lookup finds nothing, and each use then falls back to another name.
    ''' </summary>
    Private Nome_Empresa_Fantasia As String = ""
    Private NR_Inscricao_Municipal_Emissor as string = ""
    Private Qtde_Cliente_NF As Long = 1

    ''' <summary>
    ''' Resolved at the start of FormLoad. Envia_EmailNFE calls it for blind copies and for sending,
    ''' so FormLoad must have run before any send.
    ''' </summary>
    Private _envioEmailServico As IEnvioEmailServico

#Region "FUNÇÕES"

    'Converte o código informado em literal numérico para a consulta
    Private Function Codigo_Sql(ByVal valor As String) As String
        ' Returns the trimmed text as a whole-number literal, or the word NULL when it is not one.
        ' Examples: " 0042 " gives "42", while "12a" or a blank gives "NULL". A clause such as
        ' CD_NOTA = NULL then matches no rows under standard SQL null comparison, instead of
        ' producing broken SQL.
        Dim numero As Long
        If Long.TryParse(Trim(valor), numero) Then
            Return CStr(numero)
        End If
        Return "NULL"
    End Function

    'Começar pelas Configurações de SMTP
    Private Function Get_Configuracao_Email() As Boolean
        ' Reads the logged-in user's SMTP host, port and SSL flag from SEL_USUARIOS into the
        ' shared fields. It returns True only when both host and port are usable. If anything
        ' raises, the handler reports the error and the function returns its default, False.
        Try
            st_Status.Text = "Aguarde... Buscando Configuração SMTP."
            ' DoEvents lets the status label repaint before the blocking database call.
            Application.DoEvents()

            Procedures.Loading_Inicia()

            Dim Tabela As New ADODB.Recordset

            Dim Sql As String

            With Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor is used so RecordCount reports the real number of rows; a
                ' server-side forward-only cursor would report -1.
                .CursorLocation = CursorLocationEnum.adUseClient

                'SMTP - PORTA - AUTENTICAÇÃO
                Sql = "SELECT " & _
                    "DS_SMTP, " & _
                    "X_SSL, " & _
                    "NR_PORTA " & _
                    "FROM " & _
                    "DBO.SEL_USUARIOS " & _
                    "WHERE " & _
                    "CD_CODUSUARIO = " & Variaveis.Codigo_Usuario

                Call Procedures.Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Tabela, Sql)

                Sql = String.Empty
                ' When the user row is missing, the three fields keep whatever they held before,
                ' and the check after the block decides from those values.
                If .RecordCount > 0 Then
                    If Not IsDBNull(.Fields("DS_SMTP").Value) Then Ds_Smtp = .Fields("DS_SMTP").Value Else Ds_Smtp = ""
                    ' A null or non-numeric port becomes 0, which alone makes the function return
                    ' False.
                    If IsNumeric(.Fields("NR_PORTA").Value) Then Nr_Porta = .Fields("NR_PORTA").Value Else Nr_Porta = 0 'Porta Padrão
                    If Not IsDBNull(.Fields("X_SSL").Value) Then X_SSL = .Fields("X_SSL").Value Else X_SSL = False
                End If

                .Close()
                Tabela = Nothing
            End With

            Procedures.Loading_Fim()

            st_Status.Text = "Pronto."

            ' Example: host filled but port 0 gives False, and ValidaPortaEmail then warns that
            ' the user's email is not configured.
            If Ds_Smtp = "" OrElse Nr_Porta = 0 Then
                Get_Configuracao_Email = False
            Else
                Get_Configuracao_Email = True
            End If


        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    'Busca o Email do Usuário logado
    Private Sub Get_Email_Usuario()
        ' Fills sender, password, subject, message and recipient in a fixed priority. First the
        ' user row from SEL_USUARIOS is read. For NF-e document screens, a TBL_CONFIGURACOES_EMAIL
        ' row follows and wins. User values are then applied only where fields are still blank,
        ' and the client address is looked up last. It runs from FormShow, after FormLoad, so it
        ' builds on the subject and message FormLoad already set. With no user row it clears
        ' sender and password and returns before any recipient lookup.
        Try
            st_Status.Text = "Aguarde... Buscando Email do Usuário."
            Application.DoEvents()

            Procedures.Loading_Inicia()

            Dim Tabela As New ADODB.Recordset
            Dim RsConfiguracoesEmail As New ADODB.Recordset

            Dim Sql As String = ""

            ' Tabela is reused: first for the user row, then, after Close, for the recipient
            ' query.
            With Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                'BUSCANDO EMAIL USUARIO
                Sql = "SELECT " _
                    & "CD_CONFIGURACAO_EMAIL, " _
                    & "DS_EMAIL, " _
                    & "DS_EMAIL_SENHA, " _
                    & "DS_RODAPE_EMAIL, " _
                    & "DS_CABECALHO_EMAIL, " _
                    & "X_FECHAR_EMAIL, " _
                    & "X_BLOQUEAR_EMAIL_ENVIO_NFE, " _
                    & "DS_TITULO_PADRAO, " _
                    & "DS_TITULO_PADRAO_NFSE, " _
                    & "DS_CABECALHO_EMAIL_NFSE, " _
                    & "DS_RODAPE_EMAIL_NFSE " _
                    & "FROM " _
                    & "DBO.SEL_USUARIOS " _
                    & "WHERE " _
                    & "CD_CODUSUARIO = " & Variaveis.Codigo_Usuario

                Call Procedures.Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Tabela, Sql)

                Sql = String.Empty
                If .RecordCount > 0 Then

                    ' This flag decides later whether a fully successful send closes the form.
                    X_Fechar_Email = .Fields("X_FECHAR_EMAIL").Value

                    ' Because this runs after FormLoad, a non-null DS_TITULO_PADRAO replaces the
                    ' document subject FormLoad built, unless the caller passed txt_AssuntoBoleto.
                    If Me.txt_AssuntoBoleto <> "" Then
                        Me.txt_Assunto.Text = Me.txt_AssuntoBoleto
                    Else
                        If Not IsDBNull(.Fields("DS_TITULO_PADRAO").Value) Then Me.txt_Assunto.Text = .Fields("DS_TITULO_PADRAO").Value
                    End If

                    ' For the six DANFE screens, a True X_BLOQUEAR_EMAIL_ENVIO_NFE disables
                    ' contacts, recipient and blind copy, so only the address looked up below is
                    ' used. ValidaCamposEmail and the Validating handler re-enable the recipient
                    ' box when it ends up empty.
                    Select Case Variaveis.frm_Chamou

                        Case "frm_Notas_Faturamento_Danfe",
                            "frm_Outras_Notas_Danfe",
                            "frm_Pedidos_Faturamento_Agrupado_Danfe",
                            "frm_Notas_Faturamento_Dinamico_Danfe",
                            "frm_Outras_Notas_Dinamico_Danfe",
                            "frm_Impressao_Coletiva_Notas_Fiscais_Danfe"
                            If .Fields("X_BLOQUEAR_EMAIL_ENVIO_NFE").Value = True Then

                                btn_Contatos.Enabled = False

                                txt_Destinatario.Enabled = False
                                lab_Destinatario.Enabled = False

                                btn_Copia_Oculta.Enabled = False
                                txt_Copia_Oculta.Enabled = False
                                lab_Copia_Oculta.Enabled = False

                            End If
                    End Select

                    ' Only DANFE, cancellation and correction-letter screens of both note types
                    ' read the per-company email configuration. Other screens rely on the user's
                    ' own settings.
                    Select Case Variaveis.frm_Chamou

                        Case "frm_Notas_Faturamento_Danfe",
                            "frm_Outras_Notas_Danfe",
                            "frm_Notas_Faturamento_Cancelamento",
                            "frm_Outras_Notas_Cancelamento",
                            "frm_Notas_Faturamento_Carta_Correcao",
                            "frm_Outras_Notas_Carta_Correcao"

                            With RsConfiguracoesEmail
                                .ActiveConnection = ConexaoBd.CnBanco
                                .CursorLocation = CursorLocationEnum.adUseClient

                                Dim filtro As String = ""

                                ' The user's CD_CONFIGURACAO_EMAIL selects one row. Without it,
                                ' every configuration with a positive code for the current company
                                ' and branch matches, and only the first returned row is read.
                                If Not IsDBNull(Tabela.Fields("CD_CONFIGURACAO_EMAIL").Value) Then

                                    filtro = "CD_CONFIGURACAO = " & Tabela.Fields("CD_CONFIGURACAO_EMAIL").Value

                                Else

                                    filtro = "CD_CONFIGURACAO > 0 AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial

                                End If

                                'Busca o Email
                                Sql = "SELECT * FROM DBO.TBL_CONFIGURACOES_EMAIL WHERE " & filtro

                                Call Procedures.Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, RsConfiguracoesEmail, Sql)

                                Sql = String.Empty
                                If .RecordCount > 0 Then

                                    ' A row without DS_EMAIL is ignored entirely, including its
                                    ' SMTP, password and text columns.
                                    If Not IsDBNull(.Fields("DS_EMAIL").Value) Then

                                        ' This flag tells Envia_EmailNFE to keep the account name
                                        ' taken from this row.
                                        X_Email_Padrao_NFe = True

                                        txt_Rementente.Text = .Fields("DS_EMAIL").Value

                                        ''''''''''''''''''''SMTP
                                        If Not IsDBNull(.Fields("DS_SMTP_EMAIl_PADRAO").Value) Then Ds_Smtp = .Fields("DS_SMTP_EMAIl_PADRAO").Value
                                        ' Each setting is replaced only when its column holds a
                                        ' value; otherwise the field keeps what it had.
                                        If Not IsDBNull(.Fields("DS_EMAIL_NOME_CONTA").Value) Then Ds_Conta_Email = .Fields("DS_EMAIL_NOME_CONTA").Value
                                        If IsNumeric(.Fields("NR_PORTA_EMAIl_PADRAO").Value) Then Nr_Porta = .Fields("NR_PORTA_EMAIl_PADRAO").Value
                                        If Not IsDBNull(.Fields("X_SSL_EMAIl_PADRAO").Value) Then X_SSL = .Fields("X_SSL_EMAIl_PADRAO").Value

                                        If Not IsDBNull(.Fields("DS_EMAIL_SENHA").Value) Then Ds_Senha = .Fields("DS_EMAIL_SENHA").Value


                                        'CABECALHO
                                        If Not IsDBNull(.Fields("DS_CABECALHO_EMAIL").Value) Then txt_Mensagem.Text = .Fields("DS_CABECALHO_EMAIL").Value & vbCrLf & vbCrLf & txt_Mensagem.Text

                                        'RODAPE
                                        If Not IsDBNull(.Fields("DS_RODAPE_EMAIL").Value) Then
                                            ' The header is put before FormLoad's message with one
                                            ' blank line between. The footer follows after two
                                            ' blank lines, or becomes the whole text when the
                                            ' message is blank. Example: header H, message M,
                                            ' footer F gives H, blank, M, blank, blank, F.
                                            If Trim(txt_Mensagem.Text) <> "" Then
                                                txt_Mensagem.Text = txt_Mensagem.Text & vbCrLf & vbCrLf & vbCrLf & .Fields("DS_RODAPE_EMAIL").Value
                                            Else
                                                txt_Mensagem.Text = .Fields("DS_RODAPE_EMAIL").Value
                                            End If
                                        End If

                                    End If

                                End If
                                ' State 1 is ADO's adStateOpen, so the recordset is closed only if
                                ' the query actually opened it.
                                If .State = 1 Then .Close()
                            End With
                    End Select

                    ' The user's own address is only a fallback for the sender when the
                    ' configuration row left it blank.
                    If Not IsDBNull(.Fields("DS_EMAIL").Value) Then

                        If Trim(txt_Rementente.Text) = "" Then
                            txt_Rementente.Text = .Fields("DS_EMAIL").Value
                        End If

                    End If

                    If Not IsDBNull(.Fields("DS_EMAIL_SENHA").Value) Then

                        ' The same fallback applies to the password: the user's value is used only
                        ' when none came from the configuration.
                        If Trim(Ds_Senha) = "" Then
                            Ds_Senha = .Fields("DS_EMAIL_SENHA").Value
                        End If

                    End If

                    ' The user's header and footer apply only when the message is still blank, so
                    ' they never mix with text from FormLoad or from the configuration row.
                    If Trim(txt_Mensagem.Text) = "" Then
                        'CABECALHO
                        If Not IsDBNull(.Fields("DS_CABECALHO_EMAIL").Value) Then txt_Mensagem.Text = .Fields("DS_CABECALHO_EMAIL").Value

                        'RODAPE
                        If Not IsDBNull(.Fields("DS_RODAPE_EMAIL").Value) Then
                            If Trim(txt_Mensagem.Text) <> "" Then
                                txt_Mensagem.Text = txt_Mensagem.Text & vbCrLf & vbCrLf & vbCrLf & .Fields("DS_RODAPE_EMAIL").Value
                            Else
                                txt_Mensagem.Text = .Fields("DS_RODAPE_EMAIL").Value
                            End If
                        End If
                    End If

                Else
                    ' No user row: sender and password are cleared and the recipient lookup is
                    ' skipped. ValidaCamposEmail will then flag the empty sender when sending.
                    txt_Rementente.Text = ""
                    Ds_Senha = ""
                    st_Status.Text = "Email do Usuário não Configurado."
                    .Close()
                    Tabela = Nothing

                    Procedures.Loading_Fim()

                    Exit Sub
                End If

                'BUSCANDO DESTINATARIO
                st_Status.Text = "Aguarde... Buscando Email do Cliente."
                Application.DoEvents()

                ' Closing is required before the same Recordset object can open the recipient
                ' query.
                .Close()

                '[DS_EMAIL_ENTIDADE], DS_EMAIL_TRANSPORTADOR
                Select Case Variaveis.frm_Chamou

                    ' Each case builds a query returning DS_EMAIL and DS_EMAIL_TRANSPORTADOR for
                    ' the document open on the calling form, using that form's code field through
                    ' Codigo_Sql. Screens with no query here, including frm_NFe_Gerenciamento,
                    ' leave the recipient box as it was.
                    Case "frm_Notas_Faturamento_Danfe", "frm_Notas_Faturamento_Cancelamento", "frm_Notas_Faturamento_Carta_Correcao",
                        "frm_Notas_Faturamento"

                        Sql = "SELECT DS_EMAIL_CLIENTE AS DS_EMAIL, DS_EMAIL_TRANSPORTADOR FROM DBO.SEL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo_Sql(frm_Notas_Faturamento.lbl_Cod.Text)

                    Case "frm_Outras_Notas_Danfe", "frm_Outras_Notas_Cancelamento", "frm_Outras_Notas_Carta_Correcao",
                        "frm_Outras_Notas"

                        Sql = "SELECT DS_EMAIL_ENTIDADE AS DS_EMAIL, DS_EMAIL_TRANSPORTADOR FROM DBO.SEL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Codigo_Sql(frm_Outras_Notas.lbl_Cod.Text)

                    Case "frm_Orcamentos", "frm_Orcamentos_DAV"
                        ' ISNULL prefers the address recorded on the quote itself and falls back
                        ' to the entity's registered address.
                        Sql = "SELECT ISNULL(DS_EMAIL_ORCAMENTO_ENTIDADE, DS_EMAIL_ENTIDADE) AS DS_EMAIL, DS_EMAIL_TRANSPORTADOR FROM DBO.SEL_ORCAMENTOS_PESQUISA_EMAIL WHERE CD_ORCAMENTO = " & Codigo_Sql(frm_Orcamentos.lbl_Cod.Text)

                    Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_DAV"
                        Sql = "SELECT ISNULL(DS_EMAIL_ORCAMENTO_ENTIDADE, DS_EMAIL_ENTIDADE) AS DS_EMAIL, DS_EMAIL_TRANSPORTADOR FROM DBO.SEL_ORCAMENTOS_PESQUISA_EMAIL WHERE CD_ORCAMENTO = " & Codigo_Sql(frm_Orcamentos_Balcao.lbl_Cod.Text)

                    Case "frm_Ordem_Servico"
                        ' Service orders read the client code typed on the order form; the carrier
                        ' column is returned as an empty string so the code below sees no carrier
                        ' address.
                        Sql = "SELECT ISNULL(DS_EMAIL, '') AS DS_EMAIL, '' AS DS_EMAIL_TRANSPORTADOR FROM DBO.SEL_ENTIDADES_PESQUISA WHERE CD_ENTIDADE =" & Codigo_Sql(frm_Ordem_Servico.txt_Cliente.Text)

                    '''''''''NFCE
                    Case "frm_NFe_Gerenciamento"
                        Sql = String.Empty
                    Case "frm_NFCe_Gerenciamento_Danfe_NFCe"
                        ' The NFC-e key held in nomeArquivo is embedded with single quotes
                        ' doubled, and the subquery maps that key to the sale's client before
                        ' fetching the address.
                        Sql = "SELECT ISNULL(DS_EMAIL, '') AS DS_EMAIL, '' AS DS_EMAIL_TRANSPORTADOR FROM DBO.SEL_ENTIDADES_PESQUISA WHERE CD_ENTIDADE =( SELECT CD_CLIENTE FROM DBO.SEL_PDV_PESQUISA_NFCE WHERE (NR_CHAVE_NFE = '" & Replace(frm_NFCe_Gerenciamento.nomeArquivo, "'", "''") & "'))"

                End Select

                If Trim(Sql) <> "" Then
                    Call Procedures.Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Tabela, Sql)

                    If .RecordCount > 0 Then
                        ' A null client address leaves whatever was already in the recipient box.
                        If Not IsDBNull(.Fields("DS_EMAIL").Value) Then txt_Destinatario.Text = .Fields("DS_EMAIL").Value

                        ' With a client address, the carrier address is appended only when
                        ' Variaveis.X_Enviar_Email_NFe_Transportador is True. Without one, it is
                        ' appended regardless of that switch. Example: client a@x, carrier b@y,
                        ' switch on, different codes gives "a@x;b@y". With no client address the
                        ' result is ";b@y", and Envia_EmailNFE skips the empty first entry.
                        If Trim(txt_Destinatario.Text) <> "" Then
                            If Not IsDBNull(.Fields("DS_EMAIL_TRANSPORTADOR").Value) Then
                                'VERIFICAR SE ENVIA EMAIL PARA TRANSPORTADOR/ENTREGA UTILIZADO NO PARAMETRO GERAL
                                If Variaveis.X_Enviar_Email_NFe_Transportador = True Then
                                    Select Case Variaveis.frm_Chamou

                                        Case "frm_Notas_Faturamento_Danfe", "frm_Notas_Faturamento_Cancelamento", "frm_Notas_Faturamento_Carta_Correcao",
                                        "frm_Notas_Faturamento"

                                            ' When client and carrier codes on the note are equal,
                                            ' the carrier address is not added, so the same entity
                                            ' is not listed twice.
                                            If frm_Notas_Faturamento.txt_Cliente.Text = frm_Notas_Faturamento.txt_Transportador.Text Then Exit Select
                                            txt_Destinatario.Text = txt_Destinatario.Text & ";" & .Fields("DS_EMAIL_TRANSPORTADOR").Value

                                        Case "frm_Outras_Notas_Danfe", "frm_Outras_Notas_Cancelamento", "frm_Outras_Notas_Carta_Correcao",
                                        "frm_Outras_Notas"
                                            ' Outras notas apply the same rule, comparing the
                                            ' entity code with the carrier code.
                                            If frm_Outras_Notas.txt_Entidade.Text <> frm_Outras_Notas.txt_Transportador.Text Then

                                                txt_Destinatario.Text = txt_Destinatario.Text & ";" & .Fields("DS_EMAIL_TRANSPORTADOR").Value

                                            End If
                                    End Select
                                End If
                            End If
                        Else
                            If Not IsDBNull(.Fields("DS_EMAIL_TRANSPORTADOR").Value) Then

                                'VERIFICAR SE ENVIA EMAIL PARA TRANSPORTADOR/ENTREGA UTILIZADO NO PARAMETRO GERAL
                                Select Case Variaveis.frm_Chamou

                                    Case "frm_Notas_Faturamento_Danfe", "frm_Notas_Faturamento_Cancelamento", "frm_Notas_Faturamento_Carta_Correcao",
                                    "frm_Notas_Faturamento"

                                        If frm_Notas_Faturamento.txt_Cliente.Text = frm_Notas_Faturamento.txt_Transportador.Text Then Exit Select
                                        txt_Destinatario.Text = txt_Destinatario.Text & ";" & .Fields("DS_EMAIL_TRANSPORTADOR").Value

                                    Case "frm_Outras_Notas_Danfe", "frm_Outras_Notas_Cancelamento", "frm_Outras_Notas_Carta_Correcao",
                                    "frm_Outras_Notas"
                                        If frm_Outras_Notas.txt_Entidade.Text <> frm_Outras_Notas.txt_Transportador.Text Then

                                            txt_Destinatario.Text = txt_Destinatario.Text & ";" & .Fields("DS_EMAIL_TRANSPORTADOR").Value

                                        End If
                                End Select
                            End If

                        End If
                    Else
                        ' A query with no row clears the recipient, so an address typed earlier
                        ' does not survive.
                        txt_Destinatario.Text = ""
                    End If

                    .Close()
                    Tabela = Nothing
                End If
                Sql = String.Empty
            End With
            Procedures.Loading_Fim()    'Tela Bloqueada

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "FORM"

#Region "LOAD/CLOSED"

    Private Sub frm_Email_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Closing hands the form to Procedures.Libera_Form.
            Call Procedures.Libera_Form(Me)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Email_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' FormLoad is public, so the same setup can also be run directly by other code.
        FormLoad()
    End Sub

    ''' <summary>
    ''' Prepares the form for the screen named in Variaveis.frm_Chamou. It resolves the email
    ''' service and reads the trade-name settings. For NF-e screens it loads and fills the HTML
    ''' template, then sets caption, subject, message and attachments per screen, and finally stores
    ''' the screen name in Tag. Executar_Envio_Email switches on that Tag, so the send path is fixed
    ''' by the screen active at load even if frm_Chamou changes later.
    ''' </summary>
    Public Sub FormLoad()
        'Carrega o kernel aqui para ficar disponível para todos os métodos
        _envioEmailServico = IoC.Kernel.Get(Of IEnvioEmailServico)()
        Try
            Procedures.Loading_Inicia()

            'X_ENVIAR_EMAIL_NOTAS_FATURAMENTO

            X_Enviar_Email_Automaticamente = Funcoes.Busca_Campo_Tabela("", "", "X_ENVIAR_EMAIL_NOTAS_FATURAMENTO",
                                    "TBL_CONFIGURACOES_PADRAO_SISTEMA", "", "", "", False)

            'X_ENVIAR_NOME_FANTASIA_EMAIL_NOTA_FISCAL
            X_Enviar_Nome_Fantasia_Email_Nota_Fiscal = Funcoes.Busca_Campo_Tabela("", "", "X_ENVIAR_NOME_FANTASIA_EMAIL_NOTA_FISCAL",
                                    "TBL_CONFIGURACOES_PADRAO_SISTEMA", "", "", "", False)
            ' The trade name takes two lookups: company code to its CD_ENTIDADE in TBL_EMPRESAS,
            ' then that entity's DS_FANTASIA in TBL_ENTIDADES.
            If X_Enviar_Nome_Fantasia_Email_Nota_Fiscal Then
                Dim nEntidadeEmpresa As Int32 = 0
                nEntidadeEmpresa = Funcoes.Busca_Campo_Tabela("", "", "CD_ENTIDADE",
                                    "TBL_EMPRESAS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)
                Nome_Empresa_Fantasia = Funcoes.Busca_Campo_Tabela("", "", "DS_FANTASIA",
                                    "TBL_ENTIDADES", "CD_ENTIDADE = " & nEntidadeEmpresa, "", "", False)
            End If

            ' Only DANFE, cancellation and correction-letter screens get an HTML template. All
            ' other screens leave Texto_Email blank, so CorpoEmail builds a plain-text body for
            ' them.
            Select Case Variaveis.frm_Chamou

                Case "frm_Notas_Faturamento_Danfe",
                     "frm_Outras_Notas_Danfe",
                     "frm_Notas_Faturamento_Cancelamento",
                     "frm_Outras_Notas_Cancelamento",
                     "frm_Notas_Faturamento_Carta_Correcao",
                     "frm_Outras_Notas_Carta_Correcao"


                    Dim Arquivo As StreamReader
                    Dim myAssembly As Assembly

                    myAssembly = Assembly.GetExecutingAssembly()

                    'Carrega Template do E-mail para apresentação do DANFE
                    Select Case Variaveis.frm_Chamou

                        Case "frm_Notas_Faturamento_Danfe",
                             "frm_Outras_Notas_Danfe"

                            ' The embedded template is decoded as UTF-7. GetManifestResourceStream
                            ' returns Nothing for an unknown resource name, and the StreamReader
                            ' constructor then throws. That sends control to this method's handler
                            ' and skips the rest of the setup.
                            Arquivo = New StreamReader(myAssembly.GetManifestResourceStream("dalroLor.email_NFe.htm"),
                                      System.Text.Encoding.UTF7)
                            Texto_Email = Arquivo.ReadToEnd()
                            Arquivo.Close()

                        Case "frm_Notas_Faturamento_Cancelamento",
                             "frm_Outras_Notas_Cancelamento"

                            Arquivo = New StreamReader(myAssembly.GetManifestResourceStream("dalroLor.email_NFe_Cancelamento.htm"),
                                      System.Text.Encoding.UTF7)
                            Texto_Email = Arquivo.ReadToEnd()
                            Arquivo.Close()

                        Case "frm_Notas_Faturamento_Carta_Correcao",
                             "frm_Outras_Notas_Carta_Correcao"
                            Arquivo = New StreamReader(myAssembly.GetManifestResourceStream("dalroLor.email_NFe_Carta_Correcao.htm"),
                                      System.Text.Encoding.UTF7)
                            Texto_Email = Arquivo.ReadToEnd()
                            Arquivo.Close()


                    End Select

                    'Verifica Substituições no Campo Mensagem
                    If Trim(Texto_Email) <> "" Then
                        Dim Serie As String = ""
                        ' [EMPRESA] defaults to the main window caption without the brand prefix
                        ' and branch code. Example: caption "<brand> 3-ACME" on branch 3 becomes
                        ' "ACME". With the trade-name option on and a trade name found, that name
                        ' is used instead. The brand word is then stripped from whichever name was
                        ' chosen.
                        Dim Empresa As String = Replace(frm_Principal.Text, "TALNETIX " & Variaveis.Codigo_Filial & "-", "")
                        If X_Enviar_Nome_Fantasia_Email_Nota_Fiscal Then
                            If Trim(Nome_Empresa_Fantasia) <> "" Then
                                Empresa = Replace(Nome_Empresa_Fantasia, "TALNETIX", "")
                            Else
                                Empresa = Replace(Empresa, "TALNETIX", "")
                            End If
                        Else
                            Empresa = Replace(Empresa, "TALNETIX", "")
                        End If

                        ' Placeholders are filled from the calling note form; [ARQUIVO XML] is
                        ' left for the attachment step below, which knows the file actually
                        ' attached.
                        Select Case Variaveis.frm_Chamou

                            Case "frm_Notas_Faturamento_Danfe",
                                    "frm_Notas_Faturamento_Cancelamento",
                                    "frm_Notas_Faturamento_Carta_Correcao"

                                st_Status.Text = "Aguarde... Buscando Número da Série."
                                Application.DoEvents()

                                ' The series printed on the DANFE is looked up by the series code
                                ' on the note form; a non-numeric code becomes NULL and yields no
                                ' series.
                                Serie = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_SERIE_DANFE",
                                    "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_SERIE = " & Codigo_Sql(frm_Notas_Faturamento.txt_SerieNF.Text), "", "", False)

                                ' Replace swaps every occurrence of a placeholder, so a template
                                ' may repeat any of them.
                                Texto_Email = Replace(Texto_Email, "[NUMERO NF]", frm_Notas_Faturamento.ed_Documento.Text)
                                Texto_Email = Replace(Texto_Email, "[SERIE]", Serie)
                                Texto_Email = Replace(Texto_Email, "[EMPRESA]", Empresa)
                                Texto_Email = Replace(Texto_Email, "[VALOR]", frm_Notas_Faturamento.ed_VlTotalNF.Text)
                                Texto_Email = Replace(Texto_Email, "[ARQUIVO PDF]", "Danfe")
                                ' The template line naming the DANFE printout is removed by exact
                                ' text match, so the match depends on spacing and punctuation in
                                ' the template.
                                Texto_Email = Replace(Texto_Email, "- [Impressão - Danfe - Documento Auxiliar De Venda.]", "")

                            Case "frm_Outras_Notas_Danfe",
                                "frm_Outras_Notas_Cancelamento",
                                "frm_Outras_Notas_Carta_Correcao"

                                st_Status.Text = "Aguarde... Buscando Número da Série."
                                Application.DoEvents()

                                Serie = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_SERIE_DANFE",
                                    "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_SERIE = " & Codigo_Sql(frm_Outras_Notas.txt_SerieNF.Text), "", "", False)

                                Texto_Email = Replace(Texto_Email, "[NUMERO NF]", frm_Outras_Notas.ed_Documento.Text)
                                Texto_Email = Replace(Texto_Email, "[SERIE]", Serie)
                                Texto_Email = Replace(Texto_Email, "[EMPRESA]", Empresa)
                                Texto_Email = Replace(Texto_Email, "[VALOR]", frm_Outras_Notas.ed_VlTotalNF.Text)
                                Texto_Email = Replace(Texto_Email, "[ARQUIVO PDF]", "Danfe")
                                Texto_Email = Replace(Texto_Email, "- [Impressão - Danfe - Documento Auxiliar De Venda.] ", "")
                        End Select
                    End If

            End Select

            Dim oNFE As New nfe

            ' Second pass over the calling screen. It sets the caption suffix, default message and
            ' subject, and adds attachment paths found under the application folder. Everything
            ' added to lst_Anexos is what AnexosEmail sends and what Grava_Historico_Email stores.
            Select Case Variaveis.frm_Chamou
                Case "frm_Notas_Faturamento_Cancelamento" 'Cancela Prod e Servico 

                    ' Runs before the file checks below, which look for the key's -ped-can.xml in
                    ' NFe\Distribuicao first and then in NFE\Canceladas.
                    Call Procedures.Gera_XML_Cancelamento_Distribuicao(False)

                    Me.Text = Me.Text & " NF-e Venda"

                    ' The message names the trade name when the option is on and a name exists;
                    ' otherwise it names the company shown in the main window's status bar.
                    If X_Enviar_Nome_Fantasia_Email_Nota_Fiscal Then
                        If Trim(Nome_Empresa_Fantasia) <> "" Then
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML de Cancelamento da NF-e / Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & Nome_Empresa_Fantasia & "."
                        Else
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML de Cancelamento da NF-e / Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                        End If
                    Else
                        txt_Mensagem.Text = "Segue em Anexo Arquivo XML de Cancelamento da NF-e / Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                    End If

                    txt_Assunto.Text = "Arquivo XML de Cancelamento NF-e / Nota Fiscal Nr.: " & frm_Notas_Faturamento.ed_Documento.Text

                    Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_RECIBO_NFE", "TBL_NOTAS_FATURAMENTO",
                                                                                "(CD_LANCAMENTO = " & Codigo_Sql(frm_Notas_Faturamento.lbl_Cod.Text) & ")", "", "", False)

                    ' Only one cancellation XML is attached, Distribuicao winning over Canceladas.
                    ' When neither exists the user is warned, but the form stays open without the
                    ' XML.
                    If File.Exists(My.Application.Info.DirectoryPath() & "\NFe\Distribuicao\" & frm_Notas_Faturamento.ed_NFE.Text & "-ped-can.xml") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\NFe\Distribuicao\" & frm_Notas_Faturamento.ed_NFE.Text & "-ped-can.xml"))

                        If Trim(Texto_Email) <> "" Then
                            ' In the template, [ARQUIVO XML] is replaced by the note's access key
                            ' from ed_NFE.
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]", frm_Notas_Faturamento.ed_NFE.Text)
                        End If
                    ElseIf File.Exists(My.Application.Info.DirectoryPath() & "\NFE\Canceladas\" & frm_Notas_Faturamento.ed_NFE.Text & "-ped-can.xml") Then
                        lst_Anexos.Items.Add(My.Application.Info.DirectoryPath.ToString & "\NFE\Canceladas\" & frm_Notas_Faturamento.ed_NFE.Text & "-ped-can.xml")

                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]", frm_Notas_Faturamento.ed_NFE.Text)
                        End If
                    Else
                        MsgBox("Arquivo XML de Cancelamento não Localizado no Banco de Dados e no Computador Local.")
                    End If

                Case "frm_Outras_Notas_Cancelamento" 'Cancela Prod e Servico

                    ' Same flow as the invoice cancellation, reading the Outras Notas form
                    ' instead.
                    Call Procedures.Gera_XML_Cancelamento_Distribuicao(False)

                    Me.Text = Me.Text & " NF-e Venda"

                    If X_Enviar_Nome_Fantasia_Email_Nota_Fiscal Then
                        If Trim(Nome_Empresa_Fantasia) <> "" Then
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML de Cancelamento da NF-e / Nota Fiscal nr. " & frm_Outras_Notas.ed_Documento.Text & vbCrLf & " Emitido por " & Nome_Empresa_Fantasia & "."
                        Else
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML de Cancelamento da NF-e / Nota Fiscal nr. " & frm_Outras_Notas.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                        End If
                    Else
                        txt_Mensagem.Text = "Segue em Anexo Arquivo XML de Cancelamento da NF-e / Nota Fiscal nr. " & frm_Outras_Notas.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                    End If
                    txt_Assunto.Text = "Arquivo XML de Cancelamento NF-e / Nota Fiscal Nr.: " & frm_Outras_Notas.ed_Documento.Text

                    Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_RECIBO_NFE", "TBL_NOTAS_EMITIDAS",
                                                                            "(CD_NOTA = " & Codigo_Sql(frm_Outras_Notas.lbl_Cod.Text) & ")", "", "", False)

                    If File.Exists(My.Application.Info.DirectoryPath() & "\NFe\Distribuicao\" & frm_Outras_Notas.ed_NFE.Text & "-ped-can.xml") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\NFe\Distribuicao\" & frm_Outras_Notas.ed_NFE.Text & "-ped-can.xml"))
                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]", frm_Outras_Notas.ed_NFE.Text)
                        End If
                    ElseIf File.Exists(My.Application.Info.DirectoryPath() & "\NFE\Canceladas\" & frm_Outras_Notas.ed_NFE.Text & "-ped-can.xml") Then
                        lst_Anexos.Items.Add(My.Application.Info.DirectoryPath.ToString & "\NFE\Canceladas\" & frm_Outras_Notas.ed_NFE.Text & "-ped-can.xml")
                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]", frm_Outras_Notas.ed_NFE.Text)
                        End If
                    Else
                        MsgBox("Arquivo XML de Cancelamento não Localizado no Banco de Dados e no Computador Local.")
                    End If

                Case "frm_Notas_Faturamento_Carta_Correcao"

                    ' Correction letters are not regenerated here; the signed file must already be
                    ' in CCe\Assinadas.
                    Me.Text = Me.Text & " NF-e Carta de Correção"

                    If X_Enviar_Nome_Fantasia_Email_Nota_Fiscal Then
                        If Trim(Nome_Empresa_Fantasia) <> "" Then
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Carta de Correção da NF-e / Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & Nome_Empresa_Fantasia & "."
                        Else
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Carta de Correção da NF-e / Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                        End If
                    Else
                        txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Carta de Correção da NF-e / Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                    End If
                    txt_Assunto.Text = "Arquivo XML da Carta de Correção NF-e / Nota Fiscal Nr.: " & frm_Notas_Faturamento.ed_Documento.Text

                    Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_RECIBO_NFE",
                                                "TBL_NOTAS_EMITIDAS", "(CD_NOTA = " & Codigo_Sql(frm_Notas_Faturamento.lbl_Cod.Text) & ")", "", "", False)

                    ' File name is ID110110, the note key, and the correction item number with two
                    ' digits. Example: key K and item 3 gives ID110110K03.xml. CDbl throws on
                    ' non-numeric item text, which sends control to this method's error handler.
                    If File.Exists(My.Application.Info.DirectoryPath() & "\CCe\Assinadas\ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(frm_Notas_Faturamento_Carta_Correcao.ed_Item.Text), "00") & ".xml") Then

                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\CCe\Assinadas\ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(frm_Notas_Faturamento_Carta_Correcao.ed_Item.Text), "00") & ".xml"))

                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]",
                                                  "ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(frm_Notas_Faturamento_Carta_Correcao.ed_Item.Text), "00") & ".xml")
                        End If
                    ElseIf File.Exists(My.Application.Info.DirectoryPath() & "\CCe\Assinadas\ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(frm_Notas_Faturamento_Carta_Correcao.ed_Item.Text), "00") & ".xml") Then

                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\CCe\Assinadas\ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(frm_Notas_Faturamento_Carta_Correcao.ed_Item.Text), "00") & ".xml"))

                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]",
                                                  "ID110110" & frm_Notas_Faturamento.ed_NFE.Text & Format(CDbl(frm_Notas_Faturamento_Carta_Correcao.ed_Item.Text), "00") & ".xml")
                        End If
                    Else
                        MsgBox("Arquivo XML de Carta de Correção não Localizado no Banco de Dados e no Computador Local.")
                    End If

                Case "frm_Outras_Notas_Carta_Correcao"

                    ' Same correction-letter flow, reading the Outras Notas form and its
                    ' correction-letter form.
                    Me.Text = Me.Text & " NF-e Carta de Correção"

                    If X_Enviar_Nome_Fantasia_Email_Nota_Fiscal Then
                        If Trim(Nome_Empresa_Fantasia) <> "" Then
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Carta de Correção da NF-e / Nota Fiscal nr. " & frm_Outras_Notas.ed_Documento.Text & vbCrLf & " Emitido por " & Nome_Empresa_Fantasia & "."
                        Else
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Carta de Correção da NF-e / Nota Fiscal nr. " & frm_Outras_Notas.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                        End If
                    Else
                        txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Carta de Correção da NF-e / Nota Fiscal nr. " & frm_Outras_Notas.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                    End If
                    txt_Assunto.Text = "Arquivo XML da Carta de Correção NF-e / Nota Fiscal Nr.: " & frm_Outras_Notas.ed_Documento.Text

                    Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_RECIBO_NFE", "TBL_NOTAS_EMITIDAS", "(CD_NOTA = " & Codigo_Sql(frm_Outras_Notas.lbl_Cod.Text) & ")", "", "", False)

                    ' Built the same way: ID110110, key, two-digit item, .xml.
                    If File.Exists(My.Application.Info.DirectoryPath() & "\CCe\Assinadas\ID110110" & frm_Outras_Notas.ed_NFE.Text & Format(CDbl(frm_Outras_Notas_Carta_Correcao.ed_Item.Text), "00") & ".xml") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\CCe\Assinadas\ID110110" & frm_Outras_Notas.ed_NFE.Text & Format(CDbl(frm_Outras_Notas_Carta_Correcao.ed_Item.Text), "00") & ".xml"))
                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]",
                                                  "ID110110" & frm_Outras_Notas.ed_NFE.Text & Format(CDbl(frm_Outras_Notas_Carta_Correcao.ed_Item.Text), "00") & ".xml")
                        End If
                    ElseIf File.Exists(My.Application.Info.DirectoryPath() & "\CCe\Assinadas\ID110110" & frm_Outras_Notas.ed_NFE.Text & Format(CDbl(frm_Outras_Notas_Carta_Correcao.ed_Item.Text), "00") & ".xml") Then

                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\CCe\Assinadas\ID110110" & frm_Outras_Notas.ed_NFE.Text & Format(CDbl(frm_Outras_Notas_Carta_Correcao.ed_Item.Text), "00") & ".xml"))

                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]",
                                                  "ID110110" & frm_Outras_Notas.ed_NFE.Text & Format(CDbl(frm_Outras_Notas_Carta_Correcao.ed_Item.Text), "00") & ".xml")
                        End If
                    Else
                        MsgBox("Arquivo XML de Carta de Correção não Localizado no Banco de Dados e no Computador Local.")
                    End If

                Case "frm_Notas_Faturamento_Danfe" 'Produtos e Servicos

                    ' Runs before the file checks below, which look first for the authorised XML
                    ' named by NR_RECIBO_NFE.
                    Call Procedures.Gera_XML_Distribuicao(False, "")

                    Me.Text = Me.Text & " NF-e Venda"

                    If X_Enviar_Nome_Fantasia_Email_Nota_Fiscal Then
                        If Trim(Nome_Empresa_Fantasia) <> "" Then
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & Nome_Empresa_Fantasia & "."
                        Else
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                        End If
                    Else
                        txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                    End If
                    txt_Assunto.Text = "Arquivo XML NF-e Nota Fiscal Nr.: " & frm_Notas_Faturamento.ed_Documento.Text

                    ' NR_RECIBO_NFE names the authorised file. [ARQUIVO XML] gets this value when
                    ' that file is found, but the access key when only the signed file exists.
                    Dim NR_Recibo As String = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_RECIBO_NFE", "TBL_NOTAS_FATURAMENTO",
                                                            "(CD_LANCAMENTO = " & Codigo_Sql(frm_Notas_Faturamento.lbl_Cod.Text) & ")", "", "", False)

                    'Vamos verificar se é Autorizada para Enviar na Pasta NFE\Distribuicao ou Assinada na Pasta Assinada
                    If File.Exists(My.Application.Info.DirectoryPath() & "\NFe\Distribuicao\" & NR_Recibo & "-procNFe.xml") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\NFe\Distribuicao\" & NR_Recibo & "-procNFe.xml"))

                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]", NR_Recibo)
                        End If
                    ElseIf File.Exists(My.Application.Info.DirectoryPath() & "\NFE\Assinadas\" & frm_Notas_Faturamento.ed_NFE.Text & "-nfe_sign.xml") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\NFE\Assinadas\" & frm_Notas_Faturamento.ed_NFE.Text & "-nfe_sign.xml"))

                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]", frm_Notas_Faturamento.ed_NFE.Text)
                        End If
                    Else
                        MsgBox("Arquivo XML de Envio não Localizado no Banco de Dados e no Computador Local.")
                    End If

                    ' Extra PDFs carry Variaveis.Sessao_ID in their names, so only files produced
                    ' in this session are attached, and each only when it exists.
                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Danfe_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Danfe_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                    If File.Exists(My.Application.Info.DirectoryPath() & "\Arquivos\Boleto_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\Arquivos\Boleto_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                Case "frm_Notas_Faturamento"
                    ' Plain invoices attach the session's printed report rather than any XML.
                    Me.Text = Me.Text & " NF Venda"

                    If X_Enviar_Nome_Fantasia_Email_Nota_Fiscal Then
                        If Trim(Nome_Empresa_Fantasia) <> "" Then
                            txt_Mensagem.Text = "Segue em Anexo Arquivo Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & Nome_Empresa_Fantasia & "."
                        Else
                            txt_Mensagem.Text = "Segue em Anexo Arquivo Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                        End If
                    Else
                        txt_Mensagem.Text = "Segue em Anexo Arquivo Nota Fiscal nr. " & frm_Notas_Faturamento.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                    End If
                    txt_Assunto.Text = "Arquivo Nota Fiscal Nr.: " & frm_Notas_Faturamento.ed_Documento.Text

                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                    ' The session's boleto PDF is attached only when the note's collection wallet
                    ' has X_IMPRIME_BOLETO set; a non-numeric wallet code finds no wallet and
                    ' skips it.
                    If Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIME_BOLETO",
                                                  "TBL_FINANCEIRO_CARTEIRA", "(CD_CARTEIRA = " & Codigo_Sql(frm_Notas_Faturamento.txt_Carteira.Text) & ")", "", "", False) = True Then
                        If File.Exists(My.Application.Info.DirectoryPath() & "\Arquivos\Boleto_" & Variaveis.Sessao_ID & ".pdf") Then
                            lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\Arquivos\Boleto_" & Variaveis.Sessao_ID & ".pdf"))
                        End If
                    End If

                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                Case "frm_Outras_Notas_Danfe"

                    ' Same flow as the invoice DANFE, reading receipt and key from the Outras
                    ' Notas form.
                    Call Procedures.Gera_XML_Distribuicao(False, "")

                    Me.Text = Me.Text & " NF-e Outras Notas"

                    If X_Enviar_Nome_Fantasia_Email_Nota_Fiscal Then
                        If Trim(Nome_Empresa_Fantasia) <> "" Then
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Nota Fiscal nr. " & frm_Outras_Notas.ed_Documento.Text & vbCrLf & " Emitido por " & Nome_Empresa_Fantasia & "."
                        Else
                            txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Nota Fiscal nr. " & frm_Outras_Notas.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                        End If
                    Else
                        txt_Mensagem.Text = "Segue em Anexo Arquivo XML da Nota Fiscal nr. " & frm_Outras_Notas.ed_Documento.Text & vbCrLf & " Emitido por " & frm_Principal.st_Empresa.Text & "."
                    End If
                    txt_Assunto.Text = "Arquivo XML NF-e Nota Fiscal Nr.: " & frm_Outras_Notas.ed_Documento.Text

                    Dim NR_Recibo As String = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_RECIBO_NFE", "TBL_NOTAS_EMITIDAS", "(CD_NOTA = " & Codigo_Sql(frm_Outras_Notas.lbl_Cod.Text) & ")", "", "", False)

                    'Vamos verificar se é Autorizada para Enviar na Pasta NFE\Distribuicao ou Assinada na Pasta Assinada
                    If File.Exists(My.Application.Info.DirectoryPath() & "\NFe\Distribuicao\" & NR_Recibo & "-procNFe.xml") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\NFe\Distribuicao\" & NR_Recibo & "-procNFe.xml"))

                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]", NR_Recibo)
                        End If
                    ElseIf File.Exists(My.Application.Info.DirectoryPath() & "\NFE\Assinadas\" & frm_Outras_Notas.ed_NFE.Text & "-nfe_sign.xml") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\NFE\Assinadas\" & frm_Outras_Notas.ed_NFE.Text & "-nfe_sign.xml"))

                        If Trim(Texto_Email) <> "" Then
                            Texto_Email = Replace(Texto_Email, "[ARQUIVO XML]", frm_Outras_Notas.ed_NFE.Text)
                        End If
                    Else
                        MsgBox("Arquivo XML de Envio não Localizado no Banco de Dados e no Computador Local.")
                    End If

                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Danfe_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Danfe_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                    If File.Exists(My.Application.Info.DirectoryPath() & "\Arquivos\Boleto_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\Arquivos\Boleto_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                ' Generic entry used by other screens: only the session's report PDFs are
                ' attached, and subject and message are left to the caller unless the NFC-e screen
                ' condition below holds.
                Case "enviar_Email" 'RETAGUARDA: QUALQUER TELA QUE VENHA LANÇAR EMAIL

                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                    ' The cupom text applies only when the NFC-e screen reports its DANFE name. It
                    ' reads the cupom number from the grid's current row, so a row must be
                    ' selected there.
                    If frm_NFCe_Gerenciamento.identificaNomeTela = "frm_NFCe_Gerenciamento_Danfe_NFCe" Then
                        Dim nomeEmpresaEmail As String = Funcoes.retornarValorConsulta(Of String)(
                            $"SELECT DS_EMPRESA FROM TBL_EMPRESAS WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}", Nothing, False)
                        Dim nrCupomFiscal As Integer = frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("NR_CUPOM_FISCAL").Value
                        txt_Mensagem.Text =
                            $"Segue em Anexo Arquivo do Cupom Fiscal nr.{nrCupomFiscal}{vbCrLf}Emitido por {nomeEmpresaEmail}."

                        txt_Assunto.Text = $"Arquivo Cupom Fiscal Nr.: {nrCupomFiscal}"
                    End If

                Case "frm_NFCe_Gerenciamento_Danfe_NFCe"
                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf"))
                    End If
                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_Extra_" & Variaveis.Sessao_ID & ".pdf"))
                    End If
                    ' The XML is attached only when a file name is set and that file exists in
                    ' Arquivos: the sale's own XML (the nfeProc with SEFAZ's protocol once authorised).
                    If frm_NFCe_Gerenciamento.nomeArquivo <> "" Then
                        ' The sale's XML stored in TBL_PDV.IM_XML is written to
                        ' Arquivos\<nomeArquivo>.xml with a UTF-8 declaration prepended, replacing
                        ' any earlier file. CD_PDV is passed as an integer parameter. When the
                        ' column is empty, a file already on disk from before is still attached.
                        Dim Cmd_Xml As New ADODB.Command
                        Cmd_Xml.ActiveConnection = CnBanco
                        Cmd_Xml.CommandText = "SELECT IM_XML FROM DBO.TBL_PDV WHERE CD_PDV = ?"
                        Cmd_Xml.Parameters.Append(Cmd_Xml.CreateParameter("CD_PDV", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , CLng(frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value)))
                        Dim Rs_Xml As ADODB.Recordset = Cmd_Xml.Execute()
                        If Not Rs_Xml.EOF AndAlso Trim(Rs_Xml.Fields("IM_XML").Value & "") <> "" Then
                            ' CreateDirectory does nothing when the folder already exists.
                            Directory.CreateDirectory(My.Application.Info.DirectoryPath() & "\Arquivos")
                            ' File.WriteAllText writes UTF-8 without a byte-order mark, matching
                            ' the declaration placed in front of the stored text.
                            File.WriteAllText(My.Application.Info.DirectoryPath() & "\Arquivos\" & frm_NFCe_Gerenciamento.nomeArquivo & ".xml", "<?xml version=""1.0"" encoding=""UTF-8""?>" & Rs_Xml.Fields("IM_XML").Value)
                        End If
                        Rs_Xml.Close()
                        If File.Exists(My.Application.Info.DirectoryPath() & "\Arquivos\" & frm_NFCe_Gerenciamento.nomeArquivo & ".xml") Then
                            lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\Arquivos\" & frm_NFCe_Gerenciamento.nomeArquivo & ".xml"))
                        End If
                    End If
                    ' Same cupom subject and message as the generic entry, built from the selected
                    ' grid row.
                    If frm_NFCe_Gerenciamento.identificaNomeTela = "frm_NFCe_Gerenciamento_Danfe_NFCe" Then
                        Dim nomeEmpresaEmail As String = Funcoes.retornarValorConsulta(Of String)(
                            $"SELECT DS_EMPRESA FROM TBL_EMPRESAS WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}", Nothing, False)
                        Dim nrCupomFiscal As Integer = frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("NR_CUPOM_FISCAL").Value
                        txt_Mensagem.Text =
                            $"Segue em Anexo Arquivo do Cupom Fiscal nr.{nrCupomFiscal}{vbCrLf}Emitido por {nomeEmpresaEmail}."

                        txt_Assunto.Text = $"Arquivo Cupom Fiscal Nr.: {nrCupomFiscal}"
                    End If

                Case "frm_Orcamentos",
                    "frm_Orcamentos_DAV",
                    "frm_Orcamentos_Balcao",
                    "frm_Orcamentos_Balcao_DAV",
                    "frm_Orcamentos_Balcao_Comissao"

                    ' Subject uses the quote code of whichever quote form opened this one.
                    Select Case Variaveis.frm_Chamou

                        Case "frm_Orcamentos", "frm_Orcamentos_DAV", "frm_Orcamentos_Comissao"

                            txt_Assunto.Text = "Orçamento Nr.: " & frm_Orcamentos.txt_Codigo.Text

                        Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_DAV", "frm_Orcamentos_Balcao_Comissao"

                            txt_Assunto.Text = "Orçamento Nr.: " & frm_Orcamentos_Balcao.txt_Codigo.Text

                    End Select

                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

                ' Service orders attach only the session's report PDF; the recipient was looked up
                ' in Get_Email_Usuario.
                Case "frm_Ordem_Servico", "frm_Ordem_Servico_Simplificado"

                    If File.Exists(My.Application.Info.DirectoryPath() & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf") Then
                        lst_Anexos.Items.Add((My.Application.Info.DirectoryPath.ToString & "\RelatoriosPDF\Relatorio_" & Variaveis.Sessao_ID & ".pdf"))
                    End If

            End Select

            Procedures.Loading_Fim()    'Tela Bloqueada
            ' Tag freezes the calling screen for Executar_Envio_Email; setting it last means an
            ' error above leaves Tag empty and the send dispatch then matches no case.
            Me.Tag = Variaveis.frm_Chamou

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "TEXTBOX/BUTTON"
    ''' <summary>
    ''' Sends the message once per non-blank entry of txt_Destinatario split on ";", waiting on the
    ''' async service for each. It then reports, may close the form, and writes the history. The
    ''' SMTP parameters shadow the fields of the same names. Cod_Retorno becomes 1 when every send
    ''' succeeded and messages are shown, 2 on any failure, and is otherwise left as passed.
    ''' </summary>
    Private Sub Envia_EmailNFE(ByVal Ds_Smtp As String, ByVal Ds_Senha As String, ByVal Nr_Porta As Integer, ByVal X_SSL As Boolean, ByVal Ds_Destinatario As String, ByVal X_Exibir_Mensagem As Boolean, Optional ByRef Cod_Retorno As Long = 0)

        Me.Cursor = Cursors.WaitCursor

        Dim destinatario As String = ""
        ' Example: "a@x;b@y;" splits into "a@x", "b@y" and "". The empty entry is skipped, so two
        ' sends are attempted.
        Dim arrDestinatarios As String() = Split(txt_Destinatario.Text, ";")
        Dim enviosComSucesso As Integer = 0
        Dim enviosTentados As Integer = 0
        Dim erro As String = String.Empty

        'Iniciar a tela de loading mais uma vez para controle de tempo
        If X_Exibir_Mensagem Then Procedures.Loading_Inicia()

        For i As Integer = 0 To arrDestinatarios.Length - 1
            destinatario = arrDestinatarios(i)

            If Trim(destinatario) <> "" Then

                Dim enviado As ServicoResposta
                Dim email As New EnviarEmailDto

                enviosTentados += 1

                st_Status.Text = "Aguarde... Buscando Conta de Email."
                Application.DoEvents()

                ' Without a configuration row, the SMTP login name is read from the user's record
                ' on every pass of the loop.
                If Not X_Email_Padrao_NFe Then 'VALIDAÇÃO TEMPORACIA            
                    'Pegar o Email do Usuário 

                    Ds_Conta_Email = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_EMAIL_NOME_CONTA",
                                                   "TBL_USUARIOS", "CD_CODUSUARIO = " & Variaveis.Codigo_Usuario, "", "", False)
                End If

                ' A blank account name falls back to the sender address as the SMTP login.
                If Trim(Ds_Conta_Email) = "" Then
                    Ds_Conta_Email = txt_Rementente.Text
                End If

                st_Status.Text = "Aguarde... Configurando Email's de Envio."
                Application.DoEvents()

                email.Assunto = txt_Assunto.Text
                ' The body is rebuilt from the same text for every recipient, so all receive
                ' identical content.
                email.Corpo = CorpoEmail(txt_Mensagem.Text, frm_Principal.Text)
                email.Destinatario = destinatario
                email.Remetente = txt_Rementente.Text
                email.NomeRemetente = frm_Principal.st_Empresa.Text
                email.Senha = Ds_Senha
                email.Porta = Nr_Porta
                email.UsaSsl = X_SSL
                email.Host = Ds_Smtp
                email.UsuarioSMTP = Ds_Conta_Email

                st_Status.Text = "Aguarde... Anexando Arquivos."
                Application.DoEvents()

                ' Each recipient gets a fresh attachment list built from lst_Anexos.
                email.Anexos = AnexosEmail(email.Anexos)

                ' i = 0 is the first split entry. If that entry is blank it is skipped above, and
                ' no blind copy is sent at all.
                If i = 0 AndAlso Trim(txt_Copia_Oculta.Text) <> "" Then
                    'Caso tenha email em cópia oculta o envio só será feito com o primeiro destinatário
                    email.CopiasOcultas = _envioEmailServico.CopiasEmail(txt_Copia_Oculta.Text, False)
                End If

                st_Status.Text = "Aguarde... Enviando Email."
                Application.DoEvents()

                enviado = Nothing

                ' Task.Run moves the async call to a pool thread and Wait blocks the UI thread
                ' until it ends. This avoids resuming on the UI context while it is blocked. An
                ' exception from the service surfaces here as an AggregateException and goes to
                ' Executar_Envio_Email's handler, skipping the history write.
                Task.Run(Async Function()
                             enviado = Await _envioEmailServico.EnviarEmailAsync(email)
                         End Function).Wait()

                If enviado.IsSucesso Then
                    enviosComSucesso += 1
                Else
                    ' Only the error texts of failed sends are gathered, for the final message.
                    erro &= String.Join(vbCrLf, enviado.Erros.Select(Function(e) e.MensagemErro))
                End If
            End If
        Next

        If X_Exibir_Mensagem Then Procedures.Loading_Fim()

        ' Success requires at least one attempt and no failure. Example: three attempted and two
        ' succeeded shows the failure message with the collected errors and sets Cod_Retorno to 2.
        ' Zero attempts, when every entry is blank, also counts as failure.
        If enviosTentados > 0 AndAlso enviosComSucesso = enviosTentados Then
            X_Email_Enviado_Sucesso = True

            If X_Exibir_Mensagem Then
                MsgBox("E-mail Enviado com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
                Cod_Retorno = 1
            End If

            If Controle_Envio_Mutiplo = 0 Then
                If X_Fechar_Email Then
                    Me.Close()
                End If
            End If
        Else
            X_Email_Enviado_Sucesso = False

            Dim mensagem As String = "Não foi possível enviar e-mail."
            If Not String.IsNullOrEmpty(erro) Then
                mensagem &= String.Format(" Erro: {0}", erro)
            End If
            MsgBox(mensagem, MsgBoxStyle.Information, "Atenção")
            Cod_Retorno = 2
        End If

        ' History is written for both outcomes, with the success flag set just above.
        Me.Grava_Historico_Email()
        Me.Cursor = Cursors.Default

        st_Status.Text = "Pronto."

    End Sub

    ''' <summary>
    ''' Inserts one TBL_EMAIL_ENVIADO row with subject, full recipient text, sender, typed message
    ''' and a 0 or 1 success flag. It then adds one TBL_EMAIL_ENVIADO_ANEXO row per listed file that
    ''' still exists. Rows are numbered from 1 in list order and linked to the email row.
    ''' </summary>
    Private Sub Grava_Historico_Email()
        Try
            Procedures.Loading_Inicia() 'Tela Bloqueada

            Dim EmailEnviadoSucesso As Long = 0
            If X_Email_Enviado_Sucesso = False Then
                EmailEnviadoSucesso = 0
            Else
                EmailEnviadoSucesso = 1
            End If

            st_Status.Text = "Aguarde... Gravando Histórico de Email Enviados."
            Application.DoEvents()

            'HISTÓRICO DE ENVIADOS
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_EMAIL_ENVIADO " & _
            "(CD_USUARIO, " & _
            "CD_USUARIOAT, " & _
            "DS_ASSUNTO, " & _
            "DS_EMAIL_DESTINATARIO, " & _
            "DS_EMAIL_REMETENTE, " & _
            "DS_MENSAGEM, " & _
            "X_ENVIADO_SUCESSO, " & _
            "CD_EMPRESA, " & _
            "CD_FILIAL) " & _
            "VALUES " & _
            "(" & Variaveis.Codigo_Usuario & "," & Variaveis.Codigo_Usuario & ",'" & Replace(txt_Assunto.Text, "'", "''") & "', " & _
            "'" & Replace(txt_Destinatario.Text, "'", "''") & "', " & _
            "'" & Replace(txt_Rementente.Text, "'", "''") & "', " & _
            "'" & Replace(txt_Mensagem.Text, "'", "''") & "', " & _
            "" & EmailEnviadoSucesso & ", " & _
            "" & Variaveis.Codigo_Empresa & ", " & _
            "" & Variaveis.Codigo_Filial & ")")

            ' The value from Funcoes.Busca_Identity for TBL_EMAIL_ENVIADO becomes CD_EMAIL on
            ' every attachment row written below.
            Dim Cod_Historico_Email As Long = Funcoes.Busca_Identity("TBL_EMAIL_ENVIADO")

            st_Status.Text = "Aguarde... Gravando Anexos do Email."
            Application.DoEvents()

            Dim Rst As New ADODB.Recordset
            Dim Sql As String = ""
            Dim Item As Long = 1

            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            If lst_Anexos.Items.Count >= 0 Then
                For Laco As Integer = 0 To lst_Anexos.Items.Count - 1

                    If File.Exists(lst_Anexos.Items(Laco).ToString) Then

                        With Rst
                            If .State = 1 Then .Close()

                            ' The attachment table is opened only so AddNew can append a row; 2
                            ' and 2 are ADO's adOpenDynamic cursor and adLockPessimistic lock.
                            Sql = "SELECT * FROM DBO.TBL_EMAIL_ENVIADO_ANEXO WHERE CD_EMAIL = 0"
                            .Open(Sql, , 2, 2)
                            Sql = String.Empty

                            .AddNew()

                            Dim Arquivo As FileStream
                            Arquivo = New FileStream(lst_Anexos.Items(Laco).ToString, FileMode.Open, FileAccess.Read)

                            ' Upper bound Length - 1 sizes the array to the file's byte count; a
                            ' zero-length file gives an empty array.
                            Dim VetorArquivo(Arquivo.Length - 1) As Byte
                            Arquivo.Read(VetorArquivo, 0, VetorArquivo.Length)
                            Arquivo.Close()

                            ' The first matching test picks the stored name. Session DANFE, boleto
                            ' and report files keep fixed names. Paths containing Boleto_CB keep
                            ' their own file name, and signed or authorised XMLs get generic
                            ' names. Anything else, such as Relatorio_Extra_<id>.pdf or a
                            ' -ped-can.xml file, is stored as Arquivo.pdf.
                            If lst_Anexos.Items(Laco).ToString.IndexOf("Danfe_" & Variaveis.Sessao_ID & ".pdf") >= 0 Then 'DANFE
                                .Fields("DS_NOME_ARQUIVO").Value = "Danfe_" & Variaveis.Sessao_ID & ".pdf"

                            ElseIf lst_Anexos.Items(Laco).ToString.IndexOf("Boleto_" & Variaveis.Sessao_ID & ".pdf") >= 0 Or lst_Anexos.Items(Laco).ToString.Contains("Boleto_CB") Then 'BOLETO
                                If lst_Anexos.Items(Laco).ToString.Contains("Boleto_CB") Then
                                    .Fields("DS_NOME_ARQUIVO").Value = nMivorio.Tools.Utilidades.ObterNomeArquivo(lst_Anexos.Items(Laco).ToString)
                                Else
                                    .Fields("DS_NOME_ARQUIVO").Value = "Boleto_" & Variaveis.Sessao_ID & ".pdf"
                                End If

                            ElseIf lst_Anexos.Items(Laco).ToString.IndexOf("Relatorio_" & Variaveis.Sessao_ID & ".pdf") >= 0 Then 'RELATORIOS
                                .Fields("DS_NOME_ARQUIVO").Value = "Relatorio_" & Variaveis.Sessao_ID & ".pdf"

                            ElseIf lst_Anexos.Items(Laco).ToString.IndexOf("-nfe_sign.xml") >= 0 Then 'XML
                                .Fields("DS_NOME_ARQUIVO").Value = "NFE-nfe_sign.xml"

                            ElseIf lst_Anexos.Items(Laco).ToString.IndexOf("-procNFe.xml") >= 0 Then 'XML
                                .Fields("DS_NOME_ARQUIVO").Value = "NFE-procNFe.xml"

                            Else

                                .Fields("DS_NOME_ARQUIVO").Value = "Arquivo.pdf"

                            End If

                            ' CD_ITEM counts only stored files, so a missing file leaves no gap in
                            ' the numbering.
                            .Fields("CD_EMAIL").Value = Cod_Historico_Email
                            .Fields("CD_ITEM").Value = Item
                            .Fields("IM_ANEXO").Value = VetorArquivo

                            .Update()

                        End With

                        Item = Item + 1

                    End If

                Next
            End If

            If Rst.State = 1 Then Rst.Close()
            Rst = Nothing

            Procedures.Loading_Fim()

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds this user's DANFE staging rows for one note. It clears the five TMP_NFE_DANFE
    ''' tables for Variaveis.Codigo_Usuario. It then copies header, products, services, parcels and
    ''' messages of the note from their source views, each row tagged with the user code.
    ''' </summary>
    Private Sub Inserir_TMP_NFE_DANFE(ByVal Cod_Lancamento_NF As String, ByVal Documento As String)
        Try
            ' A non-numeric code becomes NULL here. The deletes below still run, but every insert
            ' then copies nothing.
            Cod_Lancamento_NF = Codigo_Sql(Cod_Lancamento_NF)

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' Deletes filter only by user, so staging from this user's previous note is removed
            ' while other users' rows are untouched.
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE WHERE (CD_USUARIO = " & Variaveis.Codigo_Usuario & ")")
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS WHERE (CD_USUARIO = " & Variaveis.Codigo_Usuario & ")")
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_PARCELAS WHERE (CD_USUARIO = " & Variaveis.Codigo_Usuario & ")")
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_DEPENDENTES WHERE (CD_USUARIO = " & Variaveis.Codigo_Usuario & ")")
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_MENSAGENS_PADRAO WHERE (CD_USUARIO = " & Variaveis.Codigo_Usuario & ")")

            frm_Principal.st_Status.Text = "Aguarde... Verificando Agrotóxicos."
            Application.DoEvents()

            Dim nTotalAgro As Long
            Dim DS_Endereco_Entrega_Embalagem As String = ""

            ' The branch's DS_ENDERECO_ENTREGA_EMBALAGEM is read only when at least one product
            ' line has X_AGROTOXICO = 1. Otherwise every product row stores an empty string there.
            nTotalAgro = Funcoes.Busca_Count("SRE_NFE_FATURAMENTO_DANFE_PRODUTOS", "CD_LANCAMENTO = " & Cod_Lancamento_NF & " AND X_AGROTOXICO = 1")
            If nTotalAgro > 0 Then

                frm_Principal.st_Status.Text = "Aguarde... Buscando Endereço de Entrega Embalagens."
                Application.DoEvents()
                DS_Endereco_Entrega_Embalagem = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name,
                                    "DS_ENDERECO_ENTREGA_EMBALAGEM", "TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS",
                                    "CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)

            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Danfe."
            Application.DoEvents()

            ' Header copy with fixed rules: CD_OPERACAO is always 1, a null NR_DOCUMENTO becomes
            ' 0, and DS_OBS joins DS_MENSAGEM and DS_OBS with nulls treated as empty text.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE(CD_USUARIO, " & _
                                         "CD_LANCAMENTO, " & _
                                         "CD_STATUS_NFE_RETORNO, " & _
                                         "NR_TIPO_NFE, " & _
                                         "NR_SERIE_DANFE, " & _
                                         "DS_NUMERACAO_VOLUMES, " & _
                                         "CD_OPERACAO, " & _
                                         "NR_ORDEM_COMPRA, " & _
                                         "IM_LOGOMARCA, " & _
                                         "CD_CLIENTE, " & _
                                         "DS_CLIENTE, " & _
                                         "DS_EMAIL_EMITENTE, " & _
                                         "NR_DDD_EMITENTE, " & _
                                         "NR_DOCUMENTO, " & _
                                         "DS_EMITENTE, " & _
                                         "DS_ENDERECO_EMITENTE, " & _
                                         "DS_BAIRRO_EMITENTE, " & _
                                         "NR_NUMERO_EMITENTE, " & _
                                         "NR_TELEFONE_EMITENTE, " & _
                                         "DS_CIDADE_EMITENTE, " & _
                                         "DS_UF_EMITENTE, " & _
                                         "IM_CODIGO_BARRAS, " & _
                                         "NR_IE_EMITENTE, " & _
                                         "NR_IE_SUBSTITUTO_EMITENTE, " & _
                                         "NR_INSCMUNICIPAL_EMITENTE, " & _
                                         "NR_CPFCNPJ_EMITENTE, " & _
                                         "DS_ENDERECO_CLIENTE, " & _
                                         "DS_COMPLEMENTO_CLIENTE, " & _
                                         "DS_BAIRRO_CLIENTE, " & _
                                         "NR_CEP_FILIAL, " & _
                                         "NR_CEP_CLIENTE, " & _
                                         "NR_NUMERO_CLIENTE, " & _
                                         "NR_DDD_CLIENTE, " & _
                                         "NR_TELEFONE_CLIENTE, " & _
                                         "DS_CIDADE_CLIENTE, " & _
                                         "DS_UF_CLIENTE, " & _
                                         "NR_CPFCNPJ_CLIENTE, " & _
                                         "NR_IE_CLIENTE, " & _
                                         "CD_FRETE, " & _
                                         "NR_ANTT, " & _
                                         "NR_PLACA, " & _
                                         "DS_UF_PLACA, " & _
                                         "DS_TRANSPORTADOR, " & _
                                         "DS_ENDERECO_TRANSPORTADOR, " & _
                                         "DS_BAIRRO_TRANSPORTADOR, " & _
                                         "NR_NUMERO_TRANSPORTADOR, " & _
                                         "DS_CIDADE_TRANSPORTADOR, " & _
                                         "DS_UF_TRANSPORTADOR, " & _
                                         "NR_CPFCNPJ_TRANSPORTADOR, " & _
                                         "NR_IE_TRANSPORTADOR, " & _
                                         "DS_OBS, " & _
                                         "NR_PROTOCOLO_NFE, " & _
                                         "DT_PROTOCOLO_NFE, " & _
                                         "DS_ESPECIE, " & _
                                         "DS_MARCA, " & _
                                         "NR_QUANTIDADE, " & _
                                         "NR_PESO_BRUTO, " & _
                                         "NR_PESO_LIQUIDO, " & _
                                         "NR_CHAVE_NFE, " & _
                                         "DT_EMISSAO, " & _
                                         "DT_SAIDA, " & _
                                         "HR_SAIDA, " & _
                                         "VL_FRETE, " & _
                                         "VL_SEGURO, " & _
                                         "VL_OUTRAS, " & _
                                         "VL_DESCONTO, " & _
                                         "VL_PRODUTOS, " & _
                                         "VL_SERVICOS, " & _
                                         "VL_TOTAL, " & _
                                         "VL_BASE_ICMS, " & _
                                         "VL_BASE_ICMS_SUBST, " & _
                                         "Vl_ICMS, " & _
                                         "Vl_ICMS_SUBST, " & _
                                         "Vl_IPI, " & _
                                         "VL_BASE_ISS, " & _
                                         "Vl_ISS, " & _
                                         "NR_ALIQUOTA_TRIBUTOS_NF, " & _
                                         "VL_TRIBUTOS_NF, " & _
                                         "DS_HOME_PAGE_EMITENTE, " &
                                         "NR_PLACA_REBOQUE, " &
                                         "NR_PLACA_REBOQUE_EXTRA, " &
                                         "NR_ANTT_REBOQUE, " &
                                         "NR_ANTT_REBOQUE_EXTRA, " &
                                         "DS_UF_PLACA_REBOQUE, " &
                                         "DS_UF_PLACA_REBOQUE_EXTRA) " & _
                                         "SELECT " & _
                                             "       " & Variaveis.Codigo_Usuario & ", " & _
                                                   "CD_LANCAMENTO, " & _
                                                   "CD_STATUS_NFE_RETORNO, " & _
                                                   "NR_TIPO_NFE, " & _
                                                   "NR_SERIE_DANFE, " & _
                                                   "DS_NUMERACAO_VOLUMES, " & _
                                                   "1, " & _
                                                   "NR_ORDEM_COMPRA, " & _
                                                   "IM_LOGOMARCA, " & _
                                                   "CD_CLIENTE, " & _
                                                   "DS_CLIENTE, " & _
                                                   "DS_EMAIL_EMITENTE, " & _
                                                   "NR_DDD_EMITENTE, " & _
                                                   "ISNULL(NR_DOCUMENTO, 0), " & _
                                                   "DS_EMITENTE, " & _
                                                   "DS_ENDERECO_EMITENTE, " & _
                                                   "DS_BAIRRO_EMITENTE, " & _
                                                   "NR_NUMERO_EMITENTE, " & _
                                                   "NR_TELEFONE_EMITENTE, " & _
                                                   "DS_CIDADE_EMITENTE, " & _
                                                   "DS_UF_EMITENTE, " & _
                                                   "IM_CODIGO_BARRAS, " & _
                                                   "NR_IE_EMITENTE, " & _
                                                   "NR_IE_SUBSTITUTO_EMITENTE, " & _
                                                   "NR_INSCMUNICIPAL_EMITENTE, " & _
                                                   "NR_CPFCNPJ_EMITENTE, " & _
                                                   "DS_ENDERECO_CLIENTE, " & _
                                                   "DS_COMPLEMENTO_CLIENTE, " & _
                                                   "DS_BAIRRO_CLIENTE, " & _
                                                   "NR_CEP_FILIAL, " & _
                                                   "NR_CEP_CLIENTE, " & _
                                                   "NR_NUMERO_CLIENTE, " & _
                                                   "NR_DDD_CLIENTE, " & _
                                                   "NR_TELEFONE_CLIENTE, " & _
                                                   "DS_CIDADE_CLIENTE, " & _
                                                   "DS_UF_CLIENTE, " & _
                                                   "NR_CPFCNPJ_CLIENTE, " & _
                                                   "NR_IE_CLIENTE, " & _
                                                   "CD_FRETE, " & _
                                                   "NR_ANTT, " & _
                                                   "NR_PLACA, " & _
                                                   "DS_UF_PLACA, " & _
                                                   "DS_TRANSPORTADOR, " & _
                                                   "DS_ENDERECO_TRANSPORTADOR, " & _
                                                   "DS_BAIRRO_TRANSPORTADOR, " & _
                                                   "NR_NUMERO_TRANSPORTADOR, " & _
                                                   "DS_CIDADE_TRANSPORTADOR, " & _
                                                   "DS_UF_TRANSPORTADOR, " & _
                                                   "NR_CPFCNPJ_TRANSPORTADOR, " & _
                                                   "NR_IE_TRANSPORTADOR, " & _
                                                   "ISNULL(DS_MENSAGEM,'') + ISNULL(DS_OBS,''), " & _
                                                   "NR_PROTOCOLO_NFE, " & _
                                                   "DT_PROTOCOLO_NFE, " & _
                                                   "DS_ESPECIE, " & _
                                                   "DS_MARCA, " & _
                                                   "NR_QUANTIDADE, " & _
                                                   "NR_PESO_BRUTO, " & _
                                                   "NR_PESO_LIQUIDO, " & _
                                                   "NR_CHAVE_NFE, " & _
                                                   "DT_EMISSAO, " & _
                                                   "DT_SAIDA, " & _
                                                   "HR_SAIDA, " & _
                                                   "VL_FRETE, " & _
                                                   "VL_SEGURO, " & _
                                                   "VL_OUTRAS, " & _
                                                   "VL_DESCONTO, " & _
                                                   "VL_PRODUTOS, " & _
                                                   "VL_SERVICOS, " & _
                                                   "VL_TOTAL, " & _
                                                   "VL_BASE_ICMS, " & _
                                                   "VL_BASE_ICMS_SUBST, " & _
                                                   "Vl_ICMS, " & _
                                                   "Vl_ICMS_SUBST, " & _
                                                   "Vl_IPI, " & _
                                                   "VL_BASE_ISS, " & _
                                                   "Vl_ISS, " & _
                                                   "NR_ALIQUOTA_TRIBUTOS_NF, " & _
                                                   "VL_TRIBUTOS_NF, " & _
                                                   "DS_HOME_PAGE_EMITENTE, " &
                                                   "NR_PLACA_REBOQUE, " &
                                                   "NR_PLACA_REBOQUE_EXTRA, " &
                                                   "NR_ANTT_REBOQUE, " &
                                                   "NR_ANTT_REBOQUE_EXTRA, " &
                                                   "DS_UF_PLACA_REBOQUE, " &
                                                   "DS_UF_PLACA_REBOQUE_EXTRA " & _
                                             "FROM DBO.SRE_NFE_FATURAMENTO_DANFE " & _
                                             "WHERE (CD_LANCAMENTO = " & Cod_Lancamento_NF & ")")

            'INSERIR PRODUTOS/SERVIÇOS NFe
            Dim cod_tipo_produto As Long = 0
            Dim cod_empresa As Long = 0

            frm_Principal.st_Status.Text = "Aguarde... Buscando Código da Empresa."
            Application.DoEvents()
            ' The company comes from the note header rather than the session, so the product-code
            ' setting matches the issuing company.
            cod_empresa = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_EMPRESA", "SEL_NFE_FATURAMENTO_CABECALHO", "CD_LANCAMENTO = " & Cod_Lancamento_NF, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Tipo de Código NF-e."
            Application.DoEvents()
            ' NR_CODIGO_PRODUTO_NFE of that company is written as a literal into every product
            ' row.
            cod_tipo_produto = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CODIGO_PRODUTO_NFE", "TBL_EMPRESAS", "CD_EMPRESA = " & cod_empresa, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Produtos - NFe."
            Application.DoEvents()

            ' Product lines: descriptions are cut to 120 characters, the embalagem address is
            ' embedded with quotes doubled, and the stored discount is the item discount plus the
            ' prorated discount.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS(CD_USUARIO, " & _
                                         "CD_LANCAMENTO, " & _
                                         "CD_ITEM, " & _
                                         "CD_MATERIAL, " & _
                                         "CD_IDENTIFICACAO, " & _
                                         "CD_MATERIAL_FORNECEDOR, " & _
                                         "NR_CODIGO_PRODUTO_NFE, " & _
                                         "CD_CME, " & _
                                         "CD_NCM, " & _
                                         "DS_ENDERECO_ENTREGA_EMBALAGEM, " & _
                                         "DS_SITTRIBUTARIA, " & _
                                         "DS_CFOP, " & _
                                         "DS_NATUREZA, " & _
                                         "DS_MATERIAL, " & _
                                         "DS_UNIDADE, " & _
                                         "DS_INFO_ADICIONAL_NFE, " & _
                                         "NR_QUANTIDADE, " & _
                                         "VL_UNITARIO, " & _
                                         "VL_TOTAL, " & _
                                         "VL_BASE_ICMS, " & _
                                         "VL_ICMS, " & _
                                         "VL_BASE_ICMS_SUBST, " & _
                                         "Vl_ICMS_SUBST, " & _
                                         "VL_IPI, " & _
                                         "AL_ICMS, " & _
                                         "AL_IPI, " & _
                                         "NR_ALIQUOTA_TRIBUTOS_NF, " & _
                                         "VL_TRIBUTOS_NF, " & _
                                         "NR_TIPO_OPERACAO, " & _
                                         "DS_CHASSI, " & _
                                         "NR_COR, " & _
                                         "DS_COR, " & _
                                         "NR_POTENCIA, " & _
                                         "NR_CILINDRADAS, " & _
                                         "NR_PESO_LIQUIDO, " & _
                                         "NR_PESO_BRUTO, " & _
                                         "NR_SERIE, " & _
                                         "NR_TIPO_COMBUSTIVEL, " & _
                                         "NR_MOTOR, " & _
                                         "NR_CAPACIDADE_TRACAO, " & _
                                         "NR_DISTANCIA_EIXOS, " & _
                                         "NR_ANO_MODELO, " & _
                                         "NR_ANO_FABRICACAO, " & _
                                         "NR_TIPO_PINTURA, " & _
                                         "NR_TIPO_VEICULO, " & _
                                         "NR_ESPECIE_VEICULO, " & _
                                         "NR_CONDICAO_CHASSI, " & _
                                         "NR_CONDICAO_VEICULO, " & _
                                         "NR_CODIGO_MARCA, " & _
                                         "NR_CODIGO_COR, " & _
                                         "NR_CAPACIDADE_LOTACAO, " & _
                                         "DS_RESTRICAO, " & _
                                         "X_VEICULOS_NOVOS_NFE, " & _
                                         "VL_DESCONTO_ITEM) " & _
                                         "SELECT " & _
                                                "                     " & Variaveis.Codigo_Usuario & ", " & _
                                                       "CD_LANCAMENTO, " & _
                                                       "CD_ITEM, " & _
                                                       "CD_MATERIAL, " & _
                                                       "CD_IDENTIFICACAO, " & _
                                                       "CD_MATERIAL_FORNECEDOR, " & _
                                                       "" & cod_tipo_produto & ", " & _
                                                       "CD_CME, " & _
                                                       "CD_NCM, " & _
                                                       "'" & Replace(DS_Endereco_Entrega_Embalagem, "'", "''") & "', " & _
                                                       "DS_SITTRIBUTARIA, " & _
                                                       "DS_CFOP, " & _
                                                       "DS_NATUREZA, " & _
                                                       "SUBSTRING(DS_MATERIAL, 1, 120), " & _
                                                       "DS_UNIDADE, " & _
                                                       "DS_INFO_ADICIONAL_NFE, " & _
                                                       "NR_QUANTIDADE, " & _
                                                       "VL_UNITARIO, " & _
                                                       "VL_TOTAL, " & _
                                                       "VL_BASE_ICMS, " & _
                                                       "VL_ICMS, " & _
                                                       "VL_BASE_ICMS_SUBST, " & _
                                                       "Vl_ICMS_SUBST, " & _
                                                       "VL_IPI, " & _
                                                       "AL_ICMS, " & _
                                                       "AL_IPI, " & _
                                                       "NR_ALIQUOTA_TRIBUTOS_NF, " & _
                                                       "VL_TRIBUTOS_NF, " & _
                                                       "NR_TIPO_OPERACAO, " & _
                                                       "DS_CHASSI, " & _
                                                       "NR_COR, " & _
                                                       "DS_COR, " & _
                                                       "NR_POTENCIA, " & _
                                                       "NR_CILINDRADAS, " & _
                                                       "NR_PESO_LIQUIDO, " & _
                                                       "NR_PESO_BRUTO, " & _
                                                       "NR_SERIE, " & _
                                                       "NR_TIPO_COMBUSTIVEL, " & _
                                                       "NR_MOTOR, " & _
                                                       "NR_CAPACIDADE_TRACAO, " & _
                                                       "NR_DISTANCIA_EIXOS, " & _
                                                       "NR_ANO_MODELO, " & _
                                                       "NR_ANO_FABRICACAO, " & _
                                                       "NR_TIPO_PINTURA, " & _
                                                       "NR_TIPO_VEICULO, " & _
                                                       "NR_ESPECIE_VEICULO, " & _
                                                       "NR_CONDICAO_CHASSI, " & _
                                                       "NR_CONDICAO_VEICULO, " & _
                                                       "NR_CODIGO_MARCA, " & _
                                                       "NR_CODIGO_COR, " & _
                                                       "NR_CAPACIDADE_LOTACAO, " & _
                                                       "DS_RESTRICAO, " & _
                                                       "X_VEICULOS_NOVOS_NFE, " & _
                                                       "VL_DESCONTO_ITEM + VL_DESCONTO_RATEADO " & _
                                                 "FROM DBO.SRE_NFE_FATURAMENTO_DANFE_PRODUTOS " & _
                                                 "WHERE (CD_LANCAMENTO =" & Cod_Lancamento_NF & ")")

            frm_Principal.st_Status.Text = "Aguarde... Buscando Serviços - NFe."
            Application.DoEvents()

            ' Service lines share the products table: CD_SERVICO goes into CD_MATERIAL, no CD_ITEM
            ' is set, and the embalagem address is always empty.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS(CD_USUARIO, " & _
                                         "CD_LANCAMENTO, " & _
                                         "CD_MATERIAL, " & _
                                         "CD_CME, " & _
                                         "CD_NCM, " & _
                                         "DS_SITTRIBUTARIA, " & _
                                         "DS_CFOP, " & _
                                         "DS_NATUREZA, " & _
                                         "DS_MATERIAL, " & _
                                         "DS_UNIDADE, " & _
                                         "NR_QUANTIDADE, " & _
                                         "VL_UNITARIO, " & _
                                         "VL_TOTAL, " & _
                                         "DS_ENDERECO_ENTREGA_EMBALAGEM, " & _
                                         "DS_INFO_ADICIONAL_NFE, " & _
                                         "VL_DESCONTO_ITEM) " & _
                                         "SELECT " & _
                                                "                     " & Variaveis.Codigo_Usuario & ", " & _
                                                       "CD_LANCAMENTO, " & _
                                                       "CD_SERVICO,  " & _
                                                       "CD_CME, " & _
                                                       "CD_NCM, " & _
                                                       "DS_SITTRIBUTARIA, " & _
                                                       "DS_CFOP, " & _
                                                       "DS_NATUREZA, " & _
                                                       "SUBSTRING(DS_SERVICO, 1, 120), " & _
                                                       "DS_UNIDADE, " & _
                                                       "NR_QUANTIDADE, " & _
                                                       "VL_UNITARIO, " & _
                                                       "VL_TOTAL, " & _
                                                       "'', " & _
                                                       "DS_INFO_ADICIONAL_NFE, " & _
                                                       "VL_DESCONTO_ITEM + VL_DESCONTO_RATEADO " & _
                                                 "FROM DBO.SRE_NFE_FATURAMENTO_DANFE_SERVICOS " & _
                                                 "WHERE (CD_LANCAMENTO = " & Cod_Lancamento_NF & ")")

            'INSERIR PARCELAS 
            frm_Principal.st_Status.Text = "Aguarde... Buscando Parcelas - NFe."
            Application.DoEvents()

            ' Only parcels flagged X_DETALHAR_PARCELAS_XML_NFE = 1 are copied. NR_DOCUMENTO comes
            ' from the Documento argument: blank gives 0, "123" gives 123, and non-numeric text
            ' gives NULL.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_PARCELAS(CD_LANCAMENTO, " & _
                                         "   CD_USUARIO, " & _
                                         "   VL_PARCELA, " & _
                                         "   NR_PARCELA, " & _
                                         "   DT_VENCIMENTO, " & _
                                         "   NR_PARCELAS, " & _
                                         "   NR_DOCUMENTO) " & _
                                         "SELECT " & _
                                                "CD_LANCAMENTO, " & Variaveis.Codigo_Usuario & ", " & _
                "VL_PARCELA, " & _
                "NR_PARCELA, " & _
                "DT_VENCIMENTO, " & _
                             "NR_PARCELAS, " & IIf(Trim(Documento) = "", "0", Codigo_Sql(Documento)) & _
                             " FROM DBO.SEL_NOTAS_FATURAMENTO_PARCELAS " & _
                             "WHERE (CD_LANCAMENTO =" & Cod_Lancamento_NF & ") AND (X_DETALHAR_PARCELAS_XML_NFE = 1)")

            'INSERIR MENSAGENS
            frm_Principal.st_Status.Text = "Aguarde... Buscando Mensagens."
            Application.DoEvents()

            ' Standard messages are copied from the note as stored, one staging row each.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_MENSAGENS_PADRAO(CD_USUARIO, " & _
                                         "        CD_LANCAMENTO, " & _
                                         "        DS_MENSAGEM) " & _
                                         "SELECT " & _
                                                "                    " & Variaveis.Codigo_Usuario & ", " & _
                                                       "CD_LANCAMENTO, " & _
                                                       "DS_MENSAGEM " & _
                                                 "FROM DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS " & _
                                                 "WHERE (CD_LANCAMENTO =" & Cod_Lancamento_NF & ")")

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

    Private Sub btn_Enviar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Enviar.Click
        Executar_Envio_Email()
    End Sub

#Region "FUNÇÕES"

    ''' <summary>
    ''' Falls back to the user's own SMTP settings only while no port is known, so a port from the
    ''' configuration row skips this lookup. It only warns: Executar_Envio_Email continues sending
    ''' even when the settings are still missing.
    ''' </summary>
    Private Sub ValidaPortaEmail()
        Try
            'VALIDA A PORTA DE EMAIL - TERMO DE ACEITE NÃO É VALIDADO
            If Nr_Porta <= 0 Then
                If Get_Configuracao_Email() = False Then
                    MsgBox("Email do Usuário não está Configurado!" & vbCrLf & "Entre no Cadastro do Usuário para Corrigir.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                End If
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Marks each empty required field through the main form's shared ErrorProvider. It then asks
    ''' Funcoes.Verifica_ErrorProvider whether errors remain on this form. Errors are only set here;
    ''' clearing them is left to the Validating handlers. If anything raises, the function returns
    ''' its default, False.
    ''' </summary>
    Private Function ValidaCamposEmail() As Boolean
        Dim Campos_Validos As Boolean = True
        Try
            If Trim(txt_Rementente.Text) = "" Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Rementente, "O Email do Remetente é Obrigatório.")
            End If

            If Trim(txt_Destinatario.Text) = "" Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Destinatario, "O Email do Destinatário é Obrigatório.")
                txt_Destinatario.Enabled = True
            End If

            If Trim(txt_Assunto.Text) = "" Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Assunto, "O Assunto deve é Obrigatório.")
            End If

            If Trim(txt_Mensagem.Text) = "" Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Mensagem, "Os dados da mensagem é Obrigatório.")
            End If

            ' The boleto screen may send without attachments; every other caller needs at least
            ' one.
            If Variaveis.frm_Chamou <> "frm_Financeiro_Baixa_Titulos_Boletos" Then
                If lst_Anexos.Items.Count <= 0 Then
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, lst_Anexos, "O Anexo deve é Obrigatório.")
                End If
            End If

            If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                ' The form is made visible first, because sending can be started by code while it
                ' is hidden, and focus cannot move to a hidden control.
                If Me.Visible = False Then Me.Visible = True
                Call Procedures.Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)

                Campos_Validos = False
            End If

            Return Campos_Validos
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Public entry for sending, used by the Enviar button and callable from other forms. It
    ''' validates, then dispatches on the Tag stored by FormLoad. Tag values not listed send nothing
    ''' and show no message.
    ''' </summary>
    Public Sub Executar_Envio_Email()
        Try
            'VALIDA PORTA
            ValidaPortaEmail()

            'VALIDA CAMPOS
            If ValidaCamposEmail() = False Then
                Exit Sub
            End If

            Dim Nome_Entidade As string = ""

            Select Case Me.Tag

                Case "frm_Notas_Faturamento"

                    st_Status.Text = "Aguarde... Buscando Nome da Entidade."
                    Application.DoEvents()

                    ' The client name is looked up and passed along before sending, reading the
                    ' client code from the note form.
                    Nome_Entidade = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ENTIDADE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Codigo_Sql(frm_Notas_Faturamento.txt_Cliente.Text), "", "", False)

                    Call Envia_EmailNFE(Ds_Smtp, Ds_Senha, Nr_Porta, X_SSL, Nome_Entidade, True)

                Case "frm_Notas_Faturamento_Danfe", "frm_Notas_Faturamento_Cancelamento", "frm_Notas_Faturamento_Carta_Correcao"

                    st_Status.Text = "Aguarde... Buscando Nome da Entidade."
                    Application.DoEvents()

                    Nome_Entidade = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ENTIDADE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Codigo_Sql(frm_Notas_Faturamento.txt_Cliente.Text), "", "", False)

                    Call Envia_EmailNFE(Ds_Smtp, Ds_Senha, Nr_Porta, X_SSL, Nome_Entidade, True)

                Case "frm_Outras_Notas_Danfe", "frm_Outras_Notas_Cancelamento", "frm_Outras_Notas_Carta_Correcao"

                    st_Status.Text = "Aguarde... Buscando Nome da Entidade."
                    Application.DoEvents()

                    Nome_Entidade = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ENTIDADE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Codigo_Sql(frm_Outras_Notas.txt_Entidade.Text), "", "", False)

                    Call Envia_EmailNFE(Ds_Smtp, Ds_Senha, Nr_Porta, X_SSL, Nome_Entidade, True)

                Case "enviar_Email", "frm_NFCe_Gerenciamento_Danfe_NFCe"
                    ' These screens have no entity lookup; the recipient text is passed as is.
                    Call Envia_EmailNFE(Ds_Smtp, Ds_Senha, Nr_Porta, X_SSL, txt_Destinatario.Text, True)

                Case "frm_Ordem_Servico", "frm_Ordem_Servico_Simplificado"
                    Call Envia_EmailNFE(Ds_Smtp, Ds_Senha, Nr_Porta, X_SSL, txt_Destinatario.Text, True)

                Case "frm_Orcamentos", "frm_Orcamentos_DAV"

                    st_Status.Text = "Aguarde... Buscando Nome da Entidade."
                    Application.DoEvents()

                    Nome_Entidade = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ENTIDADE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Codigo_Sql(frm_Orcamentos.txt_Cliente.Text), "", "", False)

                    Call Envia_EmailNFE(Ds_Smtp, Ds_Senha, Nr_Porta, X_SSL, Nome_Entidade, True)

                Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_DAV", "frm_Orcamentos_Balcao_Comissao"

                    st_Status.Text = "Aguarde... Buscando Nome da Entidade."
                    Application.DoEvents()

                    Nome_Entidade = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ENTIDADE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Codigo_Sql(frm_Orcamentos_Balcao.txt_Cliente.Text), "", "", False)

                    Call Envia_EmailNFE(Ds_Smtp, Ds_Senha, Nr_Porta, X_SSL, Nome_Entidade, True)

                ' "reenviar_Email" and the boleto screen only reach here when that was frm_Chamou
                ' at load, since FormLoad has no setup case for them.
                Case "reenviar_Email", "frm_Financeiro_Baixa_Titulos_Boletos"

                    Call Envia_EmailNFE(Ds_Smtp, Ds_Senha, Nr_Porta, X_SSL, txt_Destinatario.Text, True)

            End Select

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "TEXTBOX/BUTTON"

    Private Sub txt_Rementente_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Rementente.GotFocus
        Call Procedures.ComFocus(txt_Rementente, "Email do Remetente.", 0)
    End Sub

    Private Sub txt_Rementente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Rementente.LostFocus
        Call Procedures.SemFocus(txt_Rementente, 1)
    End Sub

    ''' <summary>
    ''' An empty text clears the error on a filled field, so a later ValidaCamposEmail check no
    ''' longer counts it.
    ''' </summary>
    Private Sub txt_Rementente_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Rementente.Validating
        Try
            If Trim(txt_Rementente.Text) = "" Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Rementente, "O Email do Remetente é Obrigatório")
            Else
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Rementente, "")
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Destinatario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Destinatario.GotFocus
        Call Procedures.ComFocus(txt_Destinatario, "Email do Destinatário.", 0)
    End Sub

    Private Sub txt_Destinatario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Destinatario.LostFocus
        Call Procedures.SemFocus(txt_Destinatario, 1)
    End Sub

    Private Sub txt_Destinatario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Destinatario.Validating
        Try
            If Trim(txt_Destinatario.Text) = "" Then
                ' Re-enabled so the user can type an address even when Get_Email_Usuario disabled
                ' the box for blocked NF-e sends.
                txt_Destinatario.Enabled = True
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Destinatario, "O Email do Destinatário é Obrigatório")
            Else
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Destinatario, "")
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Assunto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Assunto.GotFocus
        Call Procedures.ComFocus(txt_Assunto, "Assunto do Email.", 0)
    End Sub

    Private Sub txt_Assunto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Assunto.LostFocus
        Call Procedures.SemFocus(txt_Assunto, 1)
    End Sub

    Private Sub txt_Assunto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Assunto.Validating
        Try
            If Trim(txt_Assunto.Text) = "" Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Assunto, "O Assunto do Email é Obrigatório")
            Else
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Assunto, "")
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Mensagem_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Mensagem.GotFocus
        Call Procedures.ComFocus(txt_Mensagem, "Dados da Mensagem de Envio.", 0)
    End Sub

    Private Sub txt_Mensagem_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Mensagem.LostFocus
        Call Procedures.SemFocus(txt_Mensagem, 1)
    End Sub

    Private Sub txt_Mensagem_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Mensagem.Validating
        Try
            If Trim(txt_Mensagem.Text) = "" Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Mensagem, "Os dados da menagem é Obrigatório")
            Else
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Mensagem, "")
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Email_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Shown fires after Load, so Get_Email_Usuario sees the subject and message FormLoad
        ' already prepared.
        FormShow()
    End Sub

    Public Sub FormShow()
        Try
            Get_Email_Usuario()
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    Private Sub btn_Anexo_Click(sender As System.Object, e As System.EventArgs) Handles btn_Anexo.Click
        Try
            Dim Ofd_Anexo As New OpenFileDialog

            Ofd_Anexo.Title = "Selecione o Documento"

            Ofd_Anexo.InitialDirectory = My.Application.Info.DirectoryPath
            Ofd_Anexo.Filter = "Documento (*.*) |*.*"

            If Ofd_Anexo.ShowDialog = DialogResult.OK Then
                If Trim(Ofd_Anexo.FileName) <> "" Then
                    ' Only existing files are added; the same file can be added more than once and
                    ' is then sent and stored once per entry.
                    If File.Exists(Ofd_Anexo.FileName) = True Then
                        lst_Anexos.Items.Add(Ofd_Anexo.FileName)
                    End If
                End If
            End If

            Ofd_Anexo.FileName = ""

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Remover_Anexo_Click(sender As System.Object, e As System.EventArgs) Handles btn_Remover_Anexo.Click
        Try
            ' Confirmation is asked before checking the selection, so answering Yes with nothing
            ' selected does nothing.
            If MsgBox("Confirma Remover Anexo?", vbQuestion + vbYesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            Else
                If lst_Anexos.Items.Count <= 0 OrElse lst_Anexos.SelectedIndex < 0 Then
                    Exit Sub
                End If

                lst_Anexos.Items.RemoveAt(lst_Anexos.SelectedIndex)
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Copia_Oculta_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_Copia_Oculta.GotFocus
        Call Procedures.ComFocus(txt_Copia_Oculta, "Cópia Oculta.", 0)
    End Sub

    Private Sub txt_Copia_Oculta_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_Copia_Oculta.LostFocus
        Call Procedures.SemFocus(txt_Copia_Oculta, 1)
    End Sub


#End Region

#End Region

#Region "OBJETOS DE SERVICO"

    ''' <summary>
    ''' Carrega o DTO de anexos para enviar o email 
    ''' </summary>
    Private Function AnexosEmail(ByVal anexos As List(Of AnexoDto))
        ' Appends every lst_Anexos entry to the given list, creating one when Nothing is passed.
        ' Entries are not checked for existence here, unlike in Grava_Historico_Email.
        If anexos Is Nothing Then
            anexos = New List(Of AnexoDto)
        End If

        For i As Integer = 0 To lst_Anexos.Items.Count - 1
            Dim anexo = New AnexoDto(lst_Anexos.Items(i))

            anexos.Add(anexo)
        Next

        Return anexos
    End Function

    Private Function CorpoEmail(ByVal mensagem As String, ByVal nomeEmpresa As String) As String
        ' With a template, the typed text is placed at [TEXTO DIGITADO]. Without one, the body is
        ' plain text with the company name and, except on the boleto screen, a signature after six
        ' line breaks.
        If Trim(Texto_Email) <> "" Then
            'adição do HTML tag p no lugar das quebras de linha para compatibilização nos clientes de email
            mensagem = mensagem.Replace(vbLf, "<p></p>").Replace(vbCrLf, "<p></p>")

            ' vbLf is replaced first, so "A" CRLF "B" becomes "A", CR, "<p></p>", "B". A closing
            ' empty paragraph follows the text.
            Return Replace(Texto_Email, "[TEXTO DIGITADO]", mensagem & "<p></p>")
        Else
            ' Example: caption "<brand> 3-ACME" on branch 3 becomes "ACME", which is appended on
            ' its own line after the message.
            nomeEmpresa = nomeEmpresa.Replace("TALNETIX " & Variaveis.Codigo_Filial & "-", "").Replace("TALNETIX", "")
            mensagem = mensagem & vbCrLf & nomeEmpresa

            'Se for financeiro / boleto não inclui a marca do software para a marca do cliente aparecer.

            If Variaveis.frm_Chamou = "frm_Financeiro_Baixa_Titulos_Boletos" Then

                ' Boleto emails end with the company name only, without the software signature.
                Return mensagem
            Else

                Return mensagem & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & "E-mail enviado automaticamente pelo software - Sistema de Gestão." & _
                vbLf & "www.sistemagestao.example"

            End If
        End If
    End Function

#End Region

End Class
