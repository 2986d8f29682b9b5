' Handles the payment-method and printer fields of the NFC-e/SAT import form, and reads an NFC-e
' XML file into an NFe object. The Validating handlers look up a typed numeric code with a
' parameterized ADODB query on the shared connection CnBanco. A match shows its description in the
' matching label; no match flags the box through the error provider and cancels the focus change.
' Non-numeric text, the search key or a button opens a search form, with Variaveis.frm_Nome
' telling that form which field asked. Ler_XML_NFCe loads the file once as an XDocument, passes it
' to the Get_ helpers to build each section, assembles them under infNFe, and also keeps the raw
' file bytes and path.
Imports nMivorio_NFe
Imports System.Xml
Imports System.Xml.Linq
Imports Mivorio.Empresarial.Utilitarios
Imports nMivorio_CartaCorrecao
Imports nMivorio_NFe.Classes
Imports <xmlns:nfe="http://www.portalfiscal.inf.br/nfe">

Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The checks run in a fixed order. Placeholder text is ignored first, then numeric text is
    ''' looked up in the database, then other non-empty text opens the search. Empty text is
    ''' accepted and only clears the label and error. Only the "not found" branch sets e.Cancel.
    ''' </summary>
    Private Sub txt_FormaPagamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_FormaPagamento.Validating
        Try

            ' When the box still shows the descriptive placeholder held in
            ' Variaveis.txt_DescCampo, there is nothing to validate.
            If txt_FormaPagamento.Text = Variaveis.txt_DescCampo Then

                Exit Sub

            End If

            If IsNumeric(txt_FormaPagamento.Text) Then

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                ' DoEvents lets the status text repaint before the query blocks the UI thread.
                Application.DoEvents()

                Dim rst As New ADODB.Recordset
                Dim Cmd As String
                Dim Comando As New ADODB.Command

                Comando.ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount an actual row count. With a server-side
                ' cursor ADO can report -1, and the zero test below would then be skipped.
                rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Cmd = "SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (CD_FORMA_PAGAMENTO = ?)"
                Comando.CommandText = Cmd
                ' The parameter size follows the text length, so "12" gives size 2. Math.Max keeps
                ' the size at least 1.
                Comando.Parameters.Append(Comando.CreateParameter("CD_FORMA_PAGAMENTO", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(txt_FormaPagamento.Text)), txt_FormaPagamento.Text))
                rst.Open(Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Cmd = String.Empty

                If rst.RecordCount = 0 Then

                    Provider_Erro(Variaveis.ErrorProvider, txt_FormaPagamento, "Nenhum Registro com este Código.")

                    ' Cancelling keeps focus in the box until a code that exists is entered.
                    e.Cancel = True

                Else

                    ' Only the first returned row's description is shown.
                    lbl_FormaPagamento.Text = rst.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(Variaveis.ErrorProvider, txt_FormaPagamento, "")

                End If

                rst.Close()
                rst = Nothing

                Exit Sub

            End If

            If txt_FormaPagamento.Text <> "" Then

                ' The "_FormaPagto" suffix tells the shared search form that this payment field
                ' called it. The printer search instead uses the plain form name.
                Variaveis.frm_Nome = Me.Name & "_FormaPagto"
                Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_NFCeSAT", False)

                ' If the text is still non-numeric after the search call, the box, label and error
                ' are all cleared, so free text is never left behind.
                If Not IsNumeric(txt_FormaPagamento.Text) Then

                    txt_FormaPagamento.Text = ""
                    lbl_FormaPagamento.Text = ""

                    Provider_Erro(Variaveis.ErrorProvider, txt_FormaPagamento, "")

                End If

                Exit Sub

            End If

            ' Reached only for empty text: the label and any earlier error are cleared, and the
            ' empty field is allowed.
            lbl_FormaPagamento.Text = ""
            Provider_Erro(Variaveis.ErrorProvider, txt_FormaPagamento, "")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try
    End Sub

    Private Sub btn_FormaPagamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_FormaPagamento.Click
        Try

            ' Uses the same frm_Nome tag as the typed-text path, so both routes fill the field the
            ' same way.
            Variaveis.frm_Nome = Me.Name & "_FormaPagto"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_NFCeSAT", False)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try
    End Sub

    Private Sub txt_Impressora_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Impressora.GotFocus
        ComFocus(txt_Impressora, "Código da Impressora.", 1)
    End Sub

    Private Sub txt_Impressora_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Impressora.LostFocus
        SemFocus(txt_Impressora, 1)
    End Sub

    Private Sub txt_Impressora_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Impressora.KeyPress
        ' The key's character code goes through Numeros, and the returned code replaces the typed
        ' character. That function therefore decides which keys reach the box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Impressora_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Impressora.KeyDown
        Try

            ' Pressing the configured search key opens the printer search, exactly as clicking the
            ' button does.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then

                btn_ImpressoraECF_Click(sender, e)

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Unlike the payment field, an empty or non-numeric printer code shows a "required" error. In
    ''' those cases focus is not cancelled; only an unknown numeric code cancels. Progress here is
    ''' written to frm_Principal's status bar.
    ''' </summary>
    Private Sub txt_Impressora_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Impressora.Validating
        Try

            If txt_Impressora.Text = "" Then

                Provider_Erro(Variaveis.ErrorProvider, txt_Impressora, "Código da Impressora é Obrigatório.")
                lbl_Impressora.Text = ""
                Exit Sub

            End If

            If txt_Impressora.Text = Variaveis.txt_DescCampo Then

                Exit Sub

            End If

            If IsNumeric(txt_Impressora.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                Dim rst As New ADODB.Recordset
                Dim Cmd As String
                Dim Comando As New ADODB.Command

                Comando.ActiveConnection = CnBanco
                ' A client-side cursor, as in the payment lookup, so the RecordCount test below is
                ' meaningful.
                rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Cmd = "SELECT CD_IMPRESSORA, DS_IMPRESSORA, CD_FILIAL, CD_EMPRESA, DS_FILIAL, DS_EMPRESA FROM DBO.SEL_PDV_IMPRESSORAS " & _
                      "WHERE CD_IMPRESSORA  = ?"

                Comando.CommandText = Cmd
                ' The parameter size comes from the text length, with a minimum of 1.
                Comando.Parameters.Append(Comando.CreateParameter("CD_IMPRESSORA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(txt_Impressora.Text)), txt_Impressora.Text))
                rst.Open(Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Cmd = String.Empty

                If rst.RecordCount = 0 Then

                    Provider_Erro(Variaveis.ErrorProvider, txt_Impressora, "Nenhum Registro com este Código")

                    e.Cancel = True

                Else

                    ' Only DS_IMPRESSORA from the first row is used to fill the label.
                    lbl_Impressora.Text = rst.Fields("DS_IMPRESSORA").Value
                    Call Provider_Erro(Variaveis.ErrorProvider, txt_Impressora, "")

                End If

                rst.Close()
                rst = Nothing

            Else
                lbl_Impressora.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Impressora, "Código da Impressora é Obrigatório.")
                Exit Sub

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try
    End Sub

    Private Sub btn_ImpressoraECF_Click(sender As Object, e As EventArgs) Handles btn_Impressora.Click
        Try

            ' frm_Nome is the bare form name, with no suffix, which separates this search from the
            ' payment search.
            Variaveis.frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqPDV_Impressoras, "frm_Importar_NFCeSAT", False)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try
    End Sub

#Region "Metodos de Leitura de XML"

    ''' <summary>
    ''' XDocument.Load sits outside the Try, so a missing or malformed file throws straight to the
    ''' caller. Inside the Try, the first helper that fails stops assembly. The error is reported,
    ''' and nota is returned without its infNFe, protocol, bytes or path set.
    ''' </summary>
    Function Ler_XML_NFCe(ByVal Arquivo_XML As String) As NFe

        Dim NotaLida As XDocument = XDocument.Load(Arquivo_XML)

        Dim nota As New NFe
        Dim infNFe As New infNFe
        Dim ide As New ide
        Dim emit As New emit
        Dim dest As New dest
        Dim det As New List(Of det)
        Dim total As New total
        Dim transp As New transp
        Dim detPag As New List(Of pag)
        Dim ProtNFe As New TProtNFe
        Dim cobr As New cobr
        Dim duplicadas As New List(Of dup)

        Try
            ' Every helper receives the same loaded document and reads it independently. Their
            ' order only decides which failure is reported first.
            ide = Get_NFe(NotaLida)
            'Carrega a Função para obter os dados
            emit = Get_Emitente(NotaLida)
            'Carrega a Função para obter os dados
            dest = Get_Destinatario(NotaLida)
            'Carrega a Função para obter os dados
            det = Get_Produtos(NotaLida)
            'Carrega a Função para obter os dados
            total = Get_Total(NotaLida)
            'Carrega a Função para obter os dados
            transp = Get_Transportador(NotaLida)

            ProtNFe = Get_ProtocoloNFe(NotaLida)

            duplicadas = Get_Duplicadas(NotaLida)

            '' Pagamento
            detPag = Get_Pagamento(NotaLida)

            infNFe.ide = ide
            infNFe.emit = emit
            infNFe.dest = dest
            infNFe.det = det
            infNFe.total = total
            infNFe.transp = transp
            ' Duplicates are always wrapped in a cobr, even when the list is empty.
            cobr.dup = duplicadas
            infNFe.cobr = cobr

            infNFe.pag = detPag

            nota.infNFe = infNFe
            nota.protNFe = ProtNFe

            ' The file is read a second time as raw bytes. The array is sized to the stream
            ' length, so a 2048-byte file fills indices 0 to 2047.
            Dim fStream As New System.IO.FileStream(Arquivo_XML, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim byteArray(fStream.Length - 1) As Byte
            fStream.Read(byteArray, 0, byteArray.Length)

            fStream.Close()

            ' Besides the parsed sections, the raw XML and its path are kept with the note.
            nota.xml = byteArray
            nota.caminho = Arquivo_XML

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

        Return nota

    End Function

    ''' <summary>
    ''' Collects every dup element anywhere in the document, in the NFe namespace. Each field comes
    ''' from the first matching child, and a missing child leaves that field Nothing. Errors are
    ''' reported through Trata_Erros rather than thrown, and the entries added so far are still
    ''' returned.
    ''' </summary>
    Private Function Get_Duplicadas(ByVal Arquivo_XML As XDocument) As List(Of dup)
        Dim Notas As New List(Of dup)
        Try

            Dim Cobr = From xml_linq In Arquivo_XML.Descendants("{http://www.portalfiscal.inf.br/nfe}dup") Select xml_linq

            If Cobr IsNot Nothing Then

                For Ln As Integer = 0 To (Cobr.Count - 1)

                    Dim NDup As New dup

                    NDup.nDup = Cobr(Ln).Descendants("{http://www.portalfiscal.inf.br/nfe}nDup").FirstOrDefault
                    NDup.dVenc = Cobr(Ln).Descendants("{http://www.portalfiscal.inf.br/nfe}dVenc").FirstOrDefault
                    NDup.vDup = Cobr(Ln).Descendants("{http://www.portalfiscal.inf.br/nfe}vDup").FirstOrDefault

                    Notas.Add(NDup)

                Next

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & _
             "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

        Return Notas

    End Function

    ''' <summary>
    ''' Each detPag under each pag element becomes one entry, so one pag with two detPag gives two
    ''' items. The nfe: axis reads use the imported namespace prefix, and a missing child such as
    ''' vTroco yields Nothing. Errors are rethrown as Excessao wrapping the original, so
    ''' Ler_XML_NFCe's catch reports them.
    ''' </summary>
    Private Function Get_Pagamento(ByVal Arquivo_XML As XDocument) As List(Of pag)

        Dim Notas As New List(Of pag)

        Try

            Dim Pagamento = From xml_linq In Arquivo_XML.Descendants("{http://www.portalfiscal.inf.br/nfe}pag") Select xml_linq

            If Pagamento Is Nothing Then

                Return Notas

            End If

            For Each xml_linq As XElement In Pagamento

                For Each Detalhes In xml_linq.Descendants("{http://www.portalfiscal.inf.br/nfe}detPag")

                    Notas.Add(New pag With {
                             .tPag = Detalhes.<nfe:tPag>.Value,
                             .vPag = Detalhes.<nfe:vPag>.Value,
                             .vTroco = Detalhes.<nfe:vTroco>.Value
                             })

                Next

            Next

        Catch ex As Exception

            Throw New Excessao(ex.Message & vbCrLf & _
                              "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, ex)

        End Try

        Return Notas

    End Function

    Private Function Get_ProtocoloNFe(ByVal Arquivo_XML As XDocument) As TProtNFe

        Dim Arquivo = New TProtNFe
        Dim infProtNFe As New TProtNFeInfProt

        Try

            ' Only the first infProt is read. If there is none, an empty infProt is still attached
            ' to the result.
            Dim NCabec = (From xml_linq In Arquivo_XML.Descendants("{http://www.portalfiscal.inf.br/nfe}infProt") Select xml_linq).FirstOrDefault

            If Not IsNothing(NCabec) Then

                infProtNFe.chNFe = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}chNFe").FirstOrDefault
                infProtNFe.cStat = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}cStat").FirstOrDefault
                infProtNFe.dhRecbto = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}dhRecbto").FirstOrDefault
                infProtNFe.digValStr = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}digVal").FirstOrDefault
                ' Id is an attribute of infProt, not a child element. CStr on a missing attribute
                ' gives Nothing.
                infProtNFe.Id = CStr(NCabec.Attribute("Id"))
                infProtNFe.nProt = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}nProt").FirstOrDefault
                ' Only the text "1" maps to Producao. Any other value, for example "2", or a
                ' missing tpAmb gives Homologacao.
                infProtNFe.tpAmb = IIf(CStr(NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}tpAmb").FirstOrDefault) = "1", TAmb.Producao, TAmb.Homologacao)
                infProtNFe.verAplic = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}verAplic").FirstOrDefault
                infProtNFe.xMotivo = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}xMotivo").FirstOrDefault

            End If
            Arquivo.infProt = infProtNFe
        Catch ex As Exception

            Throw New Excessao(ex.Message & vbCrLf & _
                              "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, ex)
        End Try

        Return Arquivo

    End Function

    ''' <summary>
    ''' Fills ide from the first ide element in the document, taking each field from its first
    ''' matching descendant. A missing child leaves its field Nothing, and a missing ide returns an
    ''' empty object. Failures are thrown as Excessao for the caller to handle.
    ''' </summary>
    Private Function Get_NFe(ByVal Arquivo_XML As XDocument) As ide

        Dim Arquivo As New ide

        Try

            '' Dados do Cabeçalho
            Dim NCabec = (From xml_linq In Arquivo_XML.Descendants("{http://www.portalfiscal.inf.br/nfe}ide") Select xml_linq).FirstOrDefault

            If Not NCabec Is Nothing Then

                Arquivo.cUF = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}cUF").FirstOrDefault
                Arquivo.cNF = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}cNF").FirstOrDefault
                Arquivo.natOp = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}natOp").FirstOrDefault
                Arquivo.indPag = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}indPag").FirstOrDefault
                Arquivo.serie = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}serie").FirstOrDefault
                Arquivo.nNF = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}nNF").FirstOrDefault
                Arquivo.dhEmi = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}dhEmi").FirstOrDefault
                Arquivo.cMunFG = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}cMunFG").FirstOrDefault
                Arquivo.cDV = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}cDV").FirstOrDefault
                Arquivo.finNFe = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}finNFe").FirstOrDefault
                Arquivo.indFinal = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}indFinal").FirstOrDefault
                Arquivo.indPres = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}indPres").FirstOrDefault
                Arquivo.procEmi = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}procEmi").FirstOrDefault
                Arquivo.verProc = NCabec.Descendants("{http://www.portalfiscal.inf.br/nfe}verProc").FirstOrDefault

            End If

        Catch ex As Exception

            Throw New Excessao(ex.Message & vbCrLf & _
                              "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, ex)

        End Try
        Return Arquivo

    End Function

#End Region

End Class
