' Fills the address blocks of the customer form from a postal code (CEP) lookup, with one routine
' per block: the main address, billing, delivery, spouse's work and work. Each routine reads its
' own CEP field and calls ConexaoInternet to probe the lookup URL. It then loads the XML reply
' into a DataSet and copies city/UF, neighbourhood and street into that block's controls. Finally
' it resolves the city name and UF to a city code through an ADODB recordset on the database
' connection. Each CEP* field must already hold the code before its routine runs, and each routine
' writes the matching Ds_UF* field that its own SQL filter then reads. Novo is separate: it
' prepares the form for a new record, offering to save pending edits first.
Imports System.Data.Common
Imports System.Drawing
Imports ADODB
Imports System.Data
Imports System.Windows.Forms
Imports System.Net
Imports System.IO
Imports System.Math
Imports System.Reflection

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

#Region "Declarações"
    ''' <summary>
    ''' Paired per address block. Routines here only read the CEP* values and only write the Ds_UF*
    ''' values, taking the UF from the service reply; that value is used as the UF filter of the
    ''' same routine's city query. A CEP* left unassigned is Nothing, so its routine's first
    ''' .Replace throws and the Catch reports it through Trata_Erros.
    ''' </summary>
    Dim CEP As String,
        Ds_UF As String,
        CEP_Cobranca As String,
        Ds_UF_Cobranca As String,
        CEP_Entrega As String,
        Ds_UF_Entrega As String,
        CEP_Trabalho_Conjuge As String,
        Ds_UF_Trabalho_Conjuge As String,
        CEP_Trabalho As String,
        Ds_UF_Trabalho As String

#End Region

#Region "Botões"

    ''' <summary>
    ''' Comando 0 runs the button-state guards, Comando 2 closes the open TbClientes recordset, and
    ''' any other value skips both before the common reset. Every failure is routed to Trata_Erros
    ''' together with the method name.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            ' Lets the status bar repaint with the waiting message before the work below blocks
            ' the UI thread.
            Application.DoEvents()

            If Comando = 0 Then
                ' A disabled New button means the form is not in a state to start a record, so the
                ' routine restores the status text and leaves without resetting anything.
                If btn_Novo.Enabled = False Then
                    frm_Principal.st_Status.Text = "Pronto."
                    Exit Sub
                End If

                If btn_Editar.Enabled = False Then
                    ' A disabled Edit button is taken as an edit in progress; on Yes, Gravar(0)
                    ' runs before the reset, and on No the reset proceeds without saving.
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                End If
            End If

            If Comando = 2 Then
                ' State 1 is the ADO open state; closing only when open avoids an error from
                ' closing an already closed recordset.
                If TbClientes.State = 1 Then TbClientes.Close()
            End If

            ' Type_Cast and Controla_Botoes(1) run on every path that reaches here, whichever
            ' Comando was given.
            Type_Cast(Me)

            Controla_Botoes(1)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                     Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Roginas"
    ''' <summary>
    ''' Main address block; the only routine that queries SEL_ENDERECO_CIDADES and also reads
    ''' X_ESTRANGEIRA.
    ''' </summary>
    Public Sub CEP_WebService()
        Try
            Dim ds As New DataSet

            ' ConexaoInternet performs a full request to the same URL and discards the reply, so a
            ' successful lookup contacts the service twice. On failure it has already shown its
            ' message; here the field is only reformatted and its error cleared, leaving the
            ' address for manual entry.
            If ConexaoInternet("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP.Replace("-", "").Trim & "&formato=xml") = False Then
                txt_CEP.Text = Replace(txt_CEP.Text, "-", "")
                ' Hyphen removed first so it is never doubled: "01310-100" becomes "01310100",
                ' then "01310-100". Mid(…, 6, 8) keeps up to eight trailing characters, so
                ' "0131010099" becomes "01310-10099", and a short "0131" becomes "0131-".
                txt_CEP.Text = Mid(txt_CEP.Text, 1, 5) & "-" & Mid(txt_CEP.Text, 6, 8)

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "")
                Exit Sub
            End If

            ' ReadXml infers tables from the reply's elements, and Tables(0) is the first inferred
            ' one. A reply missing the CIDADE, UF, BAIRRO or LOGRADOURO columns raises an
            ' exception that lands in the Catch.
            ds.ReadXml("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP.Replace("-", "").Trim & "&formato=xml")

            ' With no row in the reply nothing on the form changes and no error marker is set.
            If ds.Tables(0).Rows.Count > 0 Then
                ' Label shows city and UF as "CITY/UF". Accents are stripped from the city only,
                ' and both parts are trimmed and uppercased.
                lbl_Cidade.Text = TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper) & "/" & _
                                 ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper
                Ds_UF = ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper

                txt_Bairro.Text = TirarAcento(ds.Tables(0).Rows(0)("BAIRRO").ToString.Trim.ToUpper)
                ' Street is the type and name joined by one space; if both are empty the field
                ' receives a single space.
                txt_Endereco.Text = TirarAcento(ds.Tables(0).Rows(0)("TIPO_LOGRADOURO").ToString.Trim.ToUpper) & " " & _
                                    TirarAcento(ds.Tables(0).Rows(0)("LOGRADOURO").ToString.Trim.ToUpper)

                txt_CEP.Text = Replace(txt_CEP.Text, "-", "")
                txt_CEP.Text = Mid(txt_CEP.Text, 1, 5) & "-" & Mid(txt_CEP.Text, 6, 8)

                Dim cnImpressora As Recordset = New Recordset
                Dim sSQL As String

                With cnImpressora
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor gives an accurate RecordCount, which the zero-row test
                    ' below relies on.
                    .CursorLocation = CursorLocationEnum.adUseClientBatch
                    ' Matches on the exact accent-free uppercase city name plus UF, the same
                    ' normalisation as the label. Single quotes are doubled inside the literals,
                    ' so a name such as D'OESTE is sent as D''OESTE.
                    sSQL = "SELECT CD_CIDADE, DS_CIDADE, X_ESTRANGEIRA FROM DBO.SEL_ENDERECO_CIDADES " &
                    "WHERE DS_CIDADE = '" & Replace(TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper), "'", "''") & "' AND DS_UF = '" & Replace(Ds_UF, "'", "''") & "'"
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, cnImpressora, sSQL)
                    sSQL = String.Empty

                    ' With several matching rows the first one's code is used; with none the city
                    ' field keeps its old text and gets the error marker.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Nenhuma Cidade Localizado no Banco de Dados com o CEP Informado.")
                    Else
                        txt_Cidade.Text = .Fields("CD_CIDADE").Value
                        ' Foreign-city flag copied alongside the city code from the same row.
                        X_ESTRANGEIRA = .Fields("X_ESTRANGEIRA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "")
                    End If

                    ' Closed inside the With block before the reference is dropped, so the
                    ' recordset is not left open on the shared connection.
                    .Close()
                End With

                cnImpressora = Nothing


                ' An empty CIDADE is the not-found case. By this point the block's fields have
                ' already been overwritten with the blank reply values and the city query has run
                ' with an empty name.
                If ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper = "" Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "CEP Nr. " & txt_CEP.Text & " não Localizado.")
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "")
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "")
                End If
            End If
        Catch ex As Exception
            ' Any exception in the steps above, including the ones from the dataset column
            ' lookups, ends here with the method name appended.
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                             Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Billing block: same steps as CEP_WebService, but using CEP_Cobranca and Ds_UF_Cobranca. The
    ''' city code comes from TBL_ENDERECO_CIDADES and no foreign flag is read.
    ''' </summary>
    Public Sub CEP_Cobranca_WebService()
        Try
            Dim ds As New DataSet

            ' Failure path only reformats the billing CEP and clears its error marker.
            If ConexaoInternet("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP_Cobranca.Replace("-", "").Trim & "&formato=xml") = False Then
                txt_CEP_Cobranca.Text = Replace(txt_CEP_Cobranca.Text, "-", "")
                txt_CEP_Cobranca.Text = Mid(txt_CEP_Cobranca.Text, 1, 5) & "-" & Mid(txt_CEP_Cobranca.Text, 6, 8)

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Cobranca, "")
                Exit Sub
            End If

            ds.ReadXml("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP_Cobranca.Replace("-", "").Trim & "&formato=xml")

            If ds.Tables(0).Rows.Count > 0 Then
                lbl_Cidade_Cobranca.Text = TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper) & "/" & _
                                 ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper
                ' Kept separate from Ds_UF so a billing lookup never changes the UF used by the
                ' main block's query.
                Ds_UF_Cobranca = ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper

                txt_Bairro_Cobranca.Text = TirarAcento(ds.Tables(0).Rows(0)("BAIRRO").ToString.Trim.ToUpper)
                txt_Endereco_Cobranca.Text = TirarAcento(ds.Tables(0).Rows(0)("TIPO_LOGRADOURO").ToString.Trim.ToUpper) & " " & _
                                             TirarAcento(ds.Tables(0).Rows(0)("LOGRADOURO").ToString.Trim.ToUpper)

                txt_CEP_Cobranca.Text = Replace(txt_CEP_Cobranca.Text, "-", "")
                txt_CEP_Cobranca.Text = Mid(txt_CEP_Cobranca.Text, 1, 5) & "-" & Mid(txt_CEP_Cobranca.Text, 6, 8)

                Dim cnImpressora As Recordset = New Recordset
                Dim sSQL As String

                With cnImpressora
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClientBatch
                    ' Same quote doubling and name normalisation as the main query; the lookup key
                    ' is the billing city and Ds_UF_Cobranca.
                    sSQL = "SELECT CD_CIDADE, DS_CIDADE FROM DBO.TBL_ENDERECO_CIDADES " &
                    "WHERE DS_CIDADE = '" & Replace(TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper), "'", "''") & "' AND DS_UF = '" & Replace(Ds_UF_Cobranca, "'", "''") & "'"
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, cnImpressora, sSQL)
                    sSQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Cobranca, "Nenhum Registro Localizado no Banco de Dados com o CEP Informado.")
                    Else
                        txt_Cidade_Cobranca.Text = .Fields("CD_CIDADE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Cobranca, "")
                    End If

                    .Close()
                End With

                cnImpressora = Nothing

                ' A blank city flags the billing CEP field, showing the already reformatted number
                ' in the message.
                If ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper = "" Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Cobranca, "CEP Nr. " & txt_CEP_Cobranca.Text & " não Localizado.")
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Cobranca, "")
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Cobranca, "")
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                             Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Delivery block: same steps, reading CEP_Entrega and writing Ds_UF_Entrega. The city code
    ''' comes from TBL_ENDERECO_CIDADES.
    ''' </summary>
    Public Sub CEP_Entrega_WebService()
        Try
            Dim ds As New DataSet

            If ConexaoInternet("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP_Entrega.Replace("-", "").Trim & "&formato=xml") = False Then
                txt_CEP_Entrega.Text = Replace(txt_CEP_Entrega.Text, "-", "")
                txt_CEP_Entrega.Text = Mid(txt_CEP_Entrega.Text, 1, 5) & "-" & Mid(txt_CEP_Entrega.Text, 6, 8)

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Entrega, "")
                Exit Sub
            End If

            ds.ReadXml("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP_Entrega.Replace("-", "").Trim & "&formato=xml")

            If ds.Tables(0).Rows.Count > 0 Then
                lbl_Cidade_Entrega.Text = TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper) & "/" & _
                                 ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper
                ' UF for the delivery query is stored here, before the SQL below concatenates it.
                Ds_UF_Entrega = ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper

                txt_Bairro_Entrega.Text = TirarAcento(ds.Tables(0).Rows(0)("BAIRRO").ToString.Trim.ToUpper)
                txt_Endereco_Entrega.Text = TirarAcento(ds.Tables(0).Rows(0)("TIPO_LOGRADOURO").ToString.Trim.ToUpper) & " " & _
                                            TirarAcento(ds.Tables(0).Rows(0)("LOGRADOURO").ToString.Trim.ToUpper)

                txt_CEP_Entrega.Text = Replace(txt_CEP_Entrega.Text, "-", "")
                txt_CEP_Entrega.Text = Mid(txt_CEP_Entrega.Text, 1, 5) & "-" & Mid(txt_CEP_Entrega.Text, 6, 8)

                Dim cnImpressora As Recordset = New Recordset
                Dim sSQL As String

                With cnImpressora
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClientBatch
                    sSQL = "SELECT CD_CIDADE, DS_CIDADE FROM DBO.TBL_ENDERECO_CIDADES " &
                    "WHERE DS_CIDADE = '" & Replace(TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper), "'", "''") & "' AND DS_UF = '" & Replace(Ds_UF_Entrega, "'", "''") & "'"
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, cnImpressora, sSQL)
                    sSQL = String.Empty

                    ' A zero count marks the delivery city field; a non-zero count copies the
                    ' first row's CD_CIDADE.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Entrega, "Nenhum Registro Localizado no Banco de Dados com o CEP Informado.")
                    Else
                        txt_Cidade_Entrega.Text = .Fields("CD_CIDADE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Entrega, "")
                    End If

                    .Close()
                End With

                cnImpressora = Nothing

                ' The same CIDADE check as the other blocks; on success it clears the markers on
                ' both the CEP and the city fields.
                If ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper = "" Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Entrega, "CEP Nr. " & txt_CEP_Entrega.Text & " não Localizado.")
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Entrega, "")
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Entrega, "")
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                             Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Spouse's-work block: same steps, reading CEP_Trabalho_Conjuge and writing
    ''' Ds_UF_Trabalho_Conjuge. The city code comes from TBL_ENDERECO_CIDADES.
    ''' </summary>
    Public Sub CEP_TabalhoConjuge_WebService()
        Try
            Dim ds As New DataSet

            If ConexaoInternet("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP_Trabalho_Conjuge.Replace("-", "").Trim & "&formato=xml") = False Then
                txt_CEP_Trabalho_Conjuge.Text = Replace(txt_CEP_Trabalho_Conjuge.Text, "-", "")
                txt_CEP_Trabalho_Conjuge.Text = Mid(txt_CEP_Trabalho_Conjuge.Text, 1, 5) & "-" & Mid(txt_CEP_Trabalho_Conjuge.Text, 6, 8)

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Trabalho_Conjuge, "")
                Exit Sub
            End If

            ds.ReadXml("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP_Trabalho_Conjuge.Replace("-", "").Trim & "&formato=xml")

            If ds.Tables(0).Rows.Count > 0 Then
                lbl_Cidade_Trabalho_Conjuge.Text = TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper) & "/" & _
                                 ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper
                Ds_UF_Trabalho_Conjuge = ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper

                txt_Bairro_Trabalho_Conjuge.Text = TirarAcento(ds.Tables(0).Rows(0)("BAIRRO").ToString.Trim.ToUpper)
                txt_Endereco_Trabalho_Conjuge.Text = TirarAcento(ds.Tables(0).Rows(0)("TIPO_LOGRADOURO").ToString.Trim.ToUpper) & " " & _
                                                     TirarAcento(ds.Tables(0).Rows(0)("LOGRADOURO").ToString.Trim.ToUpper)

                txt_CEP_Trabalho_Conjuge.Text = Replace(txt_CEP_Trabalho_Conjuge.Text, "-", "")
                ' Reformatted only after a reply with a row has arrived; on the failure path above
                ' the same formatting happens without any lookup.
                txt_CEP_Trabalho_Conjuge.Text = Mid(txt_CEP_Trabalho_Conjuge.Text, 1, 5) & "-" & Mid(txt_CEP_Trabalho_Conjuge.Text, 6, 8)

                Dim cnImpressora As Recordset = New Recordset
                Dim sSQL As String

                With cnImpressora
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClientBatch
                    ' The filter combines the spouse-work city name with Ds_UF_Trabalho_Conjuge,
                    ' both normalised as in the other blocks.
                    sSQL = "SELECT CD_CIDADE, DS_CIDADE FROM DBO.TBL_ENDERECO_CIDADES " &
                    "WHERE DS_CIDADE = '" & Replace(TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper), "'", "''") & "' AND DS_UF = '" & Replace(Ds_UF_Trabalho_Conjuge, "'", "''") & "'"
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, cnImpressora, sSQL)
                    sSQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Trabalho_Conjuge, "Nenhum Registro Localizado no Banco de Dados com o CEP Informado.")
                    Else
                        txt_Cidade_Trabalho_Conjuge.Text = .Fields("CD_CIDADE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Trabalho_Conjuge, "")
                    End If

                    .Close()
                End With

                cnImpressora = Nothing

                ' An empty city in the reply is reported on txt_CEP_Trabalho_Conjuge, even though
                ' the other spouse-work fields were already blanked.
                If ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper = "" Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Trabalho_Conjuge, "CEP Nr. " & txt_CEP_Trabalho_Conjuge.Text & " não Localizado.")
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Trabalho_Conjuge, "")
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Trabalho_Conjuge, "")
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                             Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Work block: same steps, reading CEP_Trabalho and writing Ds_UF_Trabalho. The city code comes
    ''' from TBL_ENDERECO_CIDADES.
    ''' </summary>
    Public Sub CEP_Tabalho_WebService()
        Try
            Dim ds As New DataSet

            If ConexaoInternet("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP_Trabalho.Replace("-", "").Trim & "&formato=xml") = False Then
                txt_CEP_Trabalho.Text = Replace(txt_CEP_Trabalho.Text, "-", "")
                txt_CEP_Trabalho.Text = Mid(txt_CEP_Trabalho.Text, 1, 5) & "-" & Mid(txt_CEP_Trabalho.Text, 6, 8)

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Trabalho, "")
                Exit Sub
            End If

            ds.ReadXml("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP_Trabalho.Replace("-", "").Trim & "&formato=xml")

            If ds.Tables(0).Rows.Count > 0 Then
                lbl_Cidade_Trabalho.Text = TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper) & "/" & _
                                 ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper
                ' The UF written here is the only value the following query uses for its DS_UF
                ' filter.
                Ds_UF_Trabalho = ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper

                txt_Bairro_Trabalho.Text = TirarAcento(ds.Tables(0).Rows(0)("BAIRRO").ToString.Trim.ToUpper)
                txt_Endereco_Trabalho.Text = TirarAcento(ds.Tables(0).Rows(0)("TIPO_LOGRADOURO").ToString.Trim.ToUpper) & " " & _
                                                     TirarAcento(ds.Tables(0).Rows(0)("LOGRADOURO").ToString.Trim.ToUpper)

                txt_CEP_Trabalho.Text = Replace(txt_CEP_Trabalho.Text, "-", "")
                txt_CEP_Trabalho.Text = Mid(txt_CEP_Trabalho.Text, 1, 5) & "-" & Mid(txt_CEP_Trabalho.Text, 6, 8)

                Dim cnImpressora As Recordset = New Recordset
                Dim sSQL As String

                With cnImpressora
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClientBatch
                    sSQL = "SELECT CD_CIDADE, DS_CIDADE FROM DBO.TBL_ENDERECO_CIDADES " &
                    "WHERE DS_CIDADE = '" & Replace(TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper), "'", "''") & "' AND DS_UF = '" & Replace(Ds_UF_Trabalho, "'", "''") & "'"
                    ' Abrir_RecordSet receives the method and form names along with the recordset
                    ' and the SQL.
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, cnImpressora, sSQL)
                    sSQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Trabalho, "Nenhum Registro Localizado no Banco de Dados com o CEP Informado.")
                    Else
                        txt_Cidade_Trabalho.Text = .Fields("CD_CIDADE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Trabalho, "")
                    End If

                    .Close()
                End With

                cnImpressora = Nothing

                ' Not-found check for the work block; on success it clears both the CEP and city
                ' markers.
                If ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper = "" Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Trabalho, "CEP Nr. " & txt_CEP_Trabalho.Text & " não Localizado.")
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Trabalho, "")
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Trabalho, "")
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                             Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when a response to the full request for url was obtained. The Uri is built
    ''' before the Try, so a malformed URL throws to the caller instead of returning False; in every
    ''' caller here that reaches their own Catch and Trata_Erros.
    ''' </summary>
    Public Function ConexaoInternet(ByVal url As String) As Boolean
        Dim objConexao As System.Net.WebRequest

        objConexao = System.Net.WebRequest.Create(New System.Uri(url))

        Try
            ' GetResponse sends the whole request. Any exception, such as a network failure, a
            ' timeout or an HTTP error status raised as a WebException, is treated the same as
            ' having no connection.
            objConexao.GetResponse.Close()
            objConexao = Nothing
            Return True
        Catch
            ' The message is shown here, so callers only reformat the field and exit on False
            ' without a second prompt.
            MsgBox("Não  Foi Possivel Acessar a Internet. Informe Manualmente os Dados do Endereço.", MsgBoxStyle.Critical, My.Application.Info.Title)
            ' QUANDO NAO HOUVER CONEXAO COM A INTERNET
            objConexao = Nothing
            Return False
        End Try
    End Function
#End Region

End Class
