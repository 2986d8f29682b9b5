' Stores the fiscal files of one NF-e as binary columns of a row in TBL_ARMAZENAMENTO_ARQUIVOS on
' a storage database, keyed by the access key: the authorized or signed XML, the DANFE PDF, the
' boleto PDF and the cancellation XML. Armazena_XML_WCF reads the note header from the faturamento
' view or the emitted-notes view, chosen by Nr_Origem. It then looks for each file that origin
' needs at fixed paths under the application folder. Finally it opens or reuses the storage
' connection and inserts or overwrites the matching row. The shared values X_Armazena_XML and
' Frm_Chamou steer it: the first switches the feature on, the second chooses which folder holds
' the DANFE, while the status bar of frm_Principal and the Loading_Inicia / Loading_Fim pair
' report progress around the work.
Imports System.IO

Partial Module Funcoes
    ''' <summary>
    ''' Objetivo : Rotina para Armazenar XML das Transações Faturamento | Outras Notas | Pedidos de Cancelamento.
    '''            Grava na tabela TBL_ARMAZENAMENTO_ARQUIVOS do Servidor de Armazenamento de XML.
    '''            Busca XML de Distribuição (Assinado) em (NFe\Distribuicao).
    '''            Busca XML de Assinado (Assinado) em (NFe\Assinadas).
    '''            Busca DanFe do Microterminal OnLine (Armazenado) em (Arquivos).
    '''            Busca DanFe do PDV Não OnLine (Armazenado) na pasta da aplicação.
    ''' </summary>
    ''' <param name="Nr_Origem">[0]Faturamento [1]Outras Notas [2]Boleto [3]Cancelamento Faturamento [4]Cancelamento Outras Notas</param>
    ''' <param name="Nr_Chave_NFE">Chave de Acesso da NFE</param>
    ''' <param name="Cod_Entidade">Código do Cliente</param>
    ''' <param name="Cod_Lancamento">Código do Lançamento do Faturamento | Outras Nota | Pedidos de Cancelamento</param>
    ''' <param name="cnBanco_XML">Conexão do Servidor de Armazenamento Caso Seja Diferente</param>
    Public Function Armazena_XML_WCF(Nr_Origem As Long, Nr_Chave_NFE As String, Cod_Entidade As String, Cod_Lancamento As String, Optional cnBanco_XML As ADODB.Connection = Nothing) As Boolean
        ' Any exception from the queries, the file reads or the storage Update lands in the Catch
        ' at the end, which reports it and lets the function return its default False.
        Try
            'Sai Se não está ativo no arquivo .ini
            If X_Armazena_XML = "True" Then
            Else
                ' The flag is compared as text with "True"; any other value, empty included,
                ' returns False before Loading_Inicia runs, so there is no loading indicator to
                ' close here.
                Return False
            End If

            'Sai Caso não Seja Número 
            If IsNumeric(Cod_Lancamento) = True Then
            Else
                ' Cod_Lancamento is concatenated unquoted into the WHERE clauses below and into
                ' the Busca_Campo_Tabela filters, so a code such as "12A" returns False here
                ' instead of reaching the database, while "123" passes.
                Return False
            End If

            'Inicia Variavel de Loading 
            Loading_Inicia()

            'Variaveis
            Dim rsDados As New ADODB.Recordset
            Dim strSql As String = ""
            Dim Path_XML As String = ""
            Dim Path_XML_Cancela As String = ""
            Dim Path_DANFe As String = ""
            Dim Path_BOLETO As String = ""
            ' The four sizes are Strings that receive Length / 1024, a Double, so the stored
            ' kilobyte size keeps its fraction: 3072 bytes gives "3", and 5000 bytes gives
            ' "4.8828125", written with the current culture's decimal separator.
            Dim NR_Tamanho_XML As String = ""
            Dim NR_Tamanho_DANFE As String = ""
            Dim NR_Tamanho_CANC As String = ""
            Dim NR_Tamanho_BOLETO As String = ""

            'Busca Dados do Lançamento
            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados NF [Armazenameto XML]."

            ' Origins 0, 2 and 3 read SEL_NOTAS_FATURAMENTO by CD_LANCAMENTO. Origins 1 and 4 read
            ' SEL_NOTAS_EMITIDAS by CD_NOTA and alias DS_ENTIDADE and NR_CPFCNPJ_ENTIDADE to the
            ' client column names, so the field reads at the storage step work the same for both
            ' views. Only rows with a non-null NR_CHAVE_NFE qualify. An origin outside 0 to 4
            ' leaves strSql empty.
            Select Case Nr_Origem
                Case 0
                    'Todos
                    strSql = "SELECT DS_FILIAL, NR_CPFCNPJ_FILIAL,                DS_CLIENTE,                        NR_CPFCNPJ_CLIENTE, NR_DOCUMENTO, NR_CHAVE_NFE, DT_EMISSAO, VL_TOTAL FROM DBO.SEL_NOTAS_FATURAMENTO " & _
                             "WHERE NR_CHAVE_NFE IS NOT NULL AND CD_LANCAMENTO = " & Cod_Lancamento
                Case 1
                    'Outras Notas
                    strSql = "SELECT DS_FILIAL, NR_CPFCNPJ_FILIAL, DS_ENTIDADE AS DS_CLIENTE, " & _
                             "NR_CPFCNPJ_ENTIDADE AS NR_CPFCNPJ_CLIENTE, NR_DOCUMENTO, NR_CHAVE_NFE, DT_EMISSAO, VL_TOTAL FROM DBO.SEL_NOTAS_EMITIDAS    " & _
                             "WHERE NR_CHAVE_NFE IS NOT NULL AND CD_NOTA = " & Cod_Lancamento

                Case 2
                    'Boleto
                    strSql = "SELECT DS_FILIAL, NR_CPFCNPJ_FILIAL,                DS_CLIENTE,                        NR_CPFCNPJ_CLIENTE, NR_DOCUMENTO, NR_CHAVE_NFE, DT_EMISSAO, VL_TOTAL FROM DBO.SEL_NOTAS_FATURAMENTO " & _
                             "WHERE NR_CHAVE_NFE IS NOT NULL AND CD_LANCAMENTO = " & Cod_Lancamento
                Case 3
                    'Pedidos de Cancelamento
                    strSql = "SELECT DS_FILIAL, NR_CPFCNPJ_FILIAL,                DS_CLIENTE,                        NR_CPFCNPJ_CLIENTE, NR_DOCUMENTO, NR_CHAVE_NFE, DT_EMISSAO, VL_TOTAL FROM DBO.SEL_NOTAS_FATURAMENTO " & _
                             "WHERE NR_CHAVE_NFE IS NOT NULL AND CD_LANCAMENTO = " & Cod_Lancamento
                Case 4
                    'Pedidos de Cancelamento
                    strSql = "SELECT DS_FILIAL, NR_CPFCNPJ_FILIAL, DS_ENTIDADE AS DS_CLIENTE, " & _
                             "NR_CPFCNPJ_ENTIDADE AS NR_CPFCNPJ_CLIENTE, NR_DOCUMENTO, NR_CHAVE_NFE, DT_EMISSAO, VL_TOTAL FROM DBO.SEL_NOTAS_EMITIDAS    " & _
                             "WHERE NR_CHAVE_NFE IS NOT NULL AND CD_NOTA = " & Cod_Lancamento
            End Select

            'Busca dados do Lançamento
            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Verificando Dados da NF [Armazenar XML]."

            With rsDados
                ' The note header comes from the main application connection, while the files are
                ' written through cnBanco_XML further down; the two connections are separate.
                .ActiveConnection = ConexaoBd.CnBanco
                ' CursorLocation 3 is the ADO client-side cursor, which gives a usable RecordCount
                ' for the test below; the storage recordset and the storage connection get the
                ' same setting.
                .CursorLocation = 3
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                ' Abrir_RecordSet receives this method's name, obtained by reflection, together
                ' with the recordset and the query. strSql is cleared afterwards because the
                ' storage query reuses it.
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rsDados, strSql)
                strSql = String.Empty

                ' Only the current row after opening feeds the storage fields. If the lançamento
                ' has no row with an access key, the Else branch at the end shows a message
                ' instead.
                If .RecordCount > 0 Then

                    'Path dos Arquivos
                    Path_XML = ""
                    Path_XML_Cancela = ""
                    Path_DANFe = ""
                    Path_BOLETO = ""

                    ' Each origin gathers only its own files. Origins 0 and 1 take the XML, an
                    ' optional cancellation XML and the DANFE, and origin 0 also takes the boleto.
                    ' Origin 2 takes only the boleto, and origins 3 and 4 take only the
                    ' cancellation XML.
                    Select Case Nr_Origem
                        Case 0
                            'Todos XML
                            '***************************************
                            Call Gera_XML_Distribuicao(False, "")
                            ' Both generators run before the File.Exists probes below, so the
                            ' probes see the Distribuicao folder as it stands after they return.
                            Call Gera_XML_Cancelamento_Distribuicao(False)

                            'Busca Código do Recibo
                            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Buscando Código do Recibo NF-e."
                            Dim X_NR_RECIBO_NFE As String = ""
                            ' Whichever form called, the receipt number is read from
                            ' TBL_NOTAS_FATURAMENTO for this CD_LANCAMENTO; it names the processed
                            ' distribution file.
                            Select Case Frm_Chamou
                                Case "frm_NFe_Armazena_XML_Faturamento"
                                    X_NR_RECIBO_NFE = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_RECIBO_NFE", "TBL_NOTAS_FATURAMENTO", "(CD_LANCAMENTO = " & Cod_Lancamento & ")", "", "", False)
                                Case Else
                                    X_NR_RECIBO_NFE = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_RECIBO_NFE", "TBL_NOTAS_FATURAMENTO", "(CD_LANCAMENTO = " & Cod_Lancamento & ")", "", "", False)
                            End Select

                            'Busca XML da Distribuição
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_NR_RECIBO_NFE & "-procNFe.xml") = True Then
                                ' The distribution file is named by the receipt number: a receipt
                                ' 123 gives "NFe\Distribuicao\123-procNFe.xml". When that file is
                                ' absent, the signed file named by the access key is used instead.
                                Path_XML = My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_NR_RECIBO_NFE & "-procNFe.xml"

                            ElseIf System.IO.File.Exists(My.Application.Info.DirectoryPath & "\NFE\Assinadas\" & Nr_Chave_NFE & "-nfe_sign.xml") Then
                                Path_XML = My.Application.Info.DirectoryPath & "\NFE\Assinadas\" & Nr_Chave_NFE & "-nfe_sign.xml"

                            Else
                                ' With neither XML on disk, the loading indicator is closed and
                                ' the message is shown before returning False, so nothing is
                                ' written to the storage server for this note.
                                Loading_Fim()
                                MsgBox("Não foi Possível Armazenar o XML OnLine! [Arquino XML não Localizado]", vbExclamation, My.Application.Info.Title)
                                Return False
                            End If

                            'Busca XML Cancelamento da Distribuicação
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & Nr_Chave_NFE & "-ped-can.xml") = True Then
                                ' The cancellation XML is optional for origins 0 and 1. When it is
                                ' found, it is written later to a separate row flagged X_CANCELADO
                                ' = 1.
                                Path_XML_Cancela = My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & Nr_Chave_NFE & "-ped-can.xml"
                            End If

                            ' Frm_Chamou decides where the DANFE is looked for: the Arquivos
                            ' subfolder for the faturamento storage form, and the application
                            ' folder itself for any other caller. The file in the application
                            ' folder is the one deleted once storage finishes.
                            Select Case Frm_Chamou
                                Case "frm_NFe_Armazena_XML_Faturamento"

                                    'Busca DanFe
                                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Danfe_ONLINE.pdf") = True Then
                                        Path_DANFe = My.Application.Info.DirectoryPath & "\Arquivos\Danfe_ONLINE.pdf"
                                    End If

                                    'Verifica se Gera Boleto
                                    Dim x_boleto_Pdf_Automaticamente As Boolean = False
                                    x_boleto_Pdf_Automaticamente = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_ENVIAR_BOLETO_PDF", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cod_Entidade, "", "", False)

                                    'Busca Boleto
                                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Boleto.pdf") = True Then
                                        ' For origin 0 the boleto is looked for in Arquivos
                                        ' whichever form called; origin 2 looks in the application
                                        ' folder instead.
                                        Path_BOLETO = My.Application.Info.DirectoryPath & "\Arquivos\Boleto.pdf"
                                    End If

                                Case Else

                                    'Busca DanFe
                                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Danfe_ONLINE.pdf") = True Then
                                        Path_DANFe = My.Application.Info.DirectoryPath & "\Danfe_ONLINE.pdf"
                                    End If

                                    'Busca Boleto
                                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Boleto.pdf") = True Then
                                        Path_BOLETO = My.Application.Info.DirectoryPath & "\Arquivos\Boleto.pdf"
                                    Else
                                        'Verifica se Gera Boleto
                                        Dim x_boleto_Pdf_Automaticamente As Boolean = False
                                        x_boleto_Pdf_Automaticamente = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_ENVIAR_BOLETO_PDF", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cod_Entidade, "", "", False)

                                        'Busca Boleto

                                        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Boleto.pdf") = True Then
                                            Path_BOLETO = My.Application.Info.DirectoryPath & "\Arquivos\Boleto.pdf"
                                        End If
                                    End If

                            End Select

                        ' Origin 1 follows the same steps as origin 0 with three differences: the
                        ' receipt number comes from TBL_NOTAS_EMITIDAS by CD_NOTA, the caller test
                        ' uses "frm_NFe_Armazena_XML_Outras", and no boleto is searched.
                        Case 1

                            'Todos XML
                            '***************************************
                            Call Gera_XML_Distribuicao(False, "")
                            Call Gera_XML_Cancelamento_Distribuicao(False)

                            'Busca Código do Recibo
                            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Buscando Código do Recibo NF-e."
                            Dim X_NR_RECIBO_NFE As String = ""
                            Select Case Frm_Chamou
                                Case "frm_NFe_Armazena_XML_Outras"
                                    X_NR_RECIBO_NFE = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_RECIBO_NFE", "TBL_NOTAS_EMITIDAS", "(CD_NOTA = " & Cod_Lancamento & ")", "", "", False)
                                Case Else
                                    X_NR_RECIBO_NFE = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_RECIBO_NFE", "TBL_NOTAS_EMITIDAS", "(CD_NOTA = " & Cod_Lancamento & ")", "", "", False)
                            End Select

                            'Busca XML da Distribuição
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_NR_RECIBO_NFE & "-procNFe.xml") = True Then
                                Path_XML = My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_NR_RECIBO_NFE & "-procNFe.xml"

                            ElseIf System.IO.File.Exists(My.Application.Info.DirectoryPath & "\NFE\Assinadas\" & Nr_Chave_NFE & "-nfe_sign.xml") Then
                                Path_XML = My.Application.Info.DirectoryPath & "\NFE\Assinadas\" & Nr_Chave_NFE & "-nfe_sign.xml"

                            Else
                                Loading_Fim()
                                MsgBox("Não foi Possível Armazenar o XML OnLine! [Arquino XML não Localizado]", vbExclamation, My.Application.Info.Title)
                                Return False
                            End If

                            'Busca XML Cancelamento da Distribuicação
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & Nr_Chave_NFE & "-ped-can.xml") = True Then
                                Path_XML_Cancela = My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & Nr_Chave_NFE & "-ped-can.xml"
                            End If

                            Select Case Frm_Chamou
                                Case "frm_NFe_Armazena_XML_Outras"

                                    'Busca DanFe
                                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Danfe_ONLINE.pdf") = True Then
                                        Path_DANFe = My.Application.Info.DirectoryPath & "\Arquivos\Danfe_ONLINE.pdf"
                                    End If


                                Case Else

                                    'Busca DanFe
                                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Danfe_ONLINE.pdf") = True Then
                                        Path_DANFe = My.Application.Info.DirectoryPath & "\Danfe_ONLINE.pdf"
                                    End If

                            End Select

                        ' Origin 2 stores only the boleto, taken from the application folder root
                        ' rather than from Arquivos.
                        Case 2
                            'Busca Boleto
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Boleto.pdf") = True Then
                                Path_BOLETO = My.Application.Info.DirectoryPath & "\Boleto.pdf"
                            End If

                        ' Origins 3 and 4 need only the cancellation XML, named by the access key,
                        ' and look for it after the cancellation generator has run.
                        Case 3
                            'Busca XML Cancelamento da Distribuicação
                            Call Gera_XML_Cancelamento_Distribuicao(False)
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & Nr_Chave_NFE & "-ped-can.xml") = True Then
                                Path_XML_Cancela = My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & Nr_Chave_NFE & "-ped-can.xml"
                            End If

                        Case 4
                            'Busca XML Cancelamento da Distribuicação
                            Call Gera_XML_Cancelamento_Distribuicao(False)
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & Nr_Chave_NFE & "-ped-can.xml") = True Then
                                Path_XML_Cancela = My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & Nr_Chave_NFE & "-ped-can.xml"
                            End If

                    End Select

                    'Sai se Não localizar XML e DanFe Node de Gerar / Forçar captura doXML e DanFe
                    If Trim(Path_BOLETO) = "" And Trim(Path_DANFe) = "" And Trim(Path_XML) = "" And Trim(Path_XML_Cancela) = "" Then
                        ' For origins 0 and 1, Path_XML is already set at this point or the
                        ' function has already returned. So only origins 2, 3 and 4 can take this
                        ' exit, when their single file is missing, and it returns False without
                        ' touching the storage server.
                        Loading_Fim()
                        Return False
                    End If

                    '********************************************************************************************************************************************************************************************************************************************************************************************

                    'Conecta no Servidor de Armazenamento
                    My.Forms.frm_Principal.st_Status.Text = "Aguarde... Abrindo Conexão Servidor XML."

                    Dim CnString As String
                    Dim X_Conexao_Local As Boolean = False
                    ' A caller may pass an open connection to another storage server. Only when
                    ' none is given does the method open its own, with 120-second connection and
                    ' command timeouts, and set X_Conexao_Local so that only that connection is
                    ' closed at the end.
                    If cnBanco_XML Is Nothing Then
                        CnString = "Provider=SQLOLEDB.1;Password = <SENHA>;Persist Security Info = True; User ID = nXML;Initial Catalog = nArmazena_XML; Data Source = armazenamento.example,391"
                        Dim strNomeBanco As String = "Catalogo: nArmazena_XML [Servidor: armazenamento.example,391]"
                        cnBanco_XML = New ADODB.Connection
                        With cnBanco_XML
                            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                            .ConnectionTimeout = 120
                            .CommandTimeout = 120
                            .CursorLocation = 3
                            .ConnectionString = CnString
                            .Open()
                            X_Conexao_Local = True
                            strNomeBanco = String.Empty
                            CnString = String.Empty
                        End With
                    End If

                    'Abre Tabela de Armazenamento
                    My.Forms.frm_Principal.st_Status.Text = "Aguarde... Pesquisando Arquivo XML OnLine."

                    Dim rsXML As New ADODB.Recordset
                    With rsXML
                        .ActiveConnection = cnBanco_XML
                        .CursorLocation = 3
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                        ' Quotes in the key are doubled for the SQL literal, so a key such as A'B
                        ' becomes 'A''B'.
                        strSql = "SELECT * FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE (NR_CHAVE_ACESSO = '" & Replace(Nr_Chave_NFE, "'", "''") & "')"
                        ' The row that origins 0 and 1 update is therefore the non-cancelled one.
                        ' For origin 3 or 4, the first row with the key receives the cancellation
                        ' XML in IM_XML and the flag, and that row may be the same active row.
                        If Nr_Origem = 0 Or Nr_Origem = 1 Then strSql = strSql & " AND (ISNULL(X_CANCELADO, 0) = 0)"
                        ' The recordset is reopened on the storage connection with a pessimistic
                        ' lock, so the field assignments below can be written back by Update.
                        .Open(strSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                        strSql = String.Empty

                        'Cria registro caso não exista"
                        My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gravando Arquivo XML OnLine."

                        ' For origins 0 and 1 the filter excludes rows with X_CANCELADO = 1; there is
                        ' no ORDER BY. When several rows share the key, the one returned first is
                        ' overwritten. With no match, AddNew starts a row that Update inserts.
                        If .RecordCount <= 0 Then
                            .AddNew()
                        End If

                        'Grava Campo de perguisa no XML"
                        .Fields("DS_EMITENTE").Value = Mid(rsDados.Fields("DS_FILIAL").Value, 1, 100)
                        .Fields("DS_DESTINATARIO").Value = Mid(rsDados.Fields("DS_CLIENTE").Value, 1, 100)
                        .Fields("DT_EMISSAO").Value = rsDados.Fields("DT_EMISSAO").Value

                        .Fields("NR_CPFCNPJ_EMITENTE").Value = rsDados.Fields("NR_CPFCNPJ_FILIAL").Value
                        .Fields("NR_CPFCNPJ_DESTINATARIO").Value = rsDados.Fields("NR_CPFCNPJ_CLIENTE").Value

                        .Fields("NR_TIPO_ARQUIVO").Value = 0
                        .Fields("NR_CHAVE_ACESSO").Value = Nr_Chave_NFE
                        .Fields("NR_DOCUMENTO").Value = rsDados.Fields("NR_DOCUMENTO").Value
                        .Fields("VL_TOTAL").Value = rsDados.Fields("VL_TOTAL").Value
                        .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)


                        ' Origins 0 and 1 fill IM_XML and IM_DANFE only for the files found. A
                        ' column whose file is missing keeps what an existing row already held, or
                        ' stays unset on a new row.
                        Select Case Nr_Origem
                            Case 0, 1

                                'Grava XML
                                '---------------------------------------------------------------------------
                                If Trim(Path_XML) = "" Then
                                Else
                                    'Le o arquivo de xml e verifica o seu tamanho
                                    NR_Tamanho_XML = My.Computer.FileSystem.GetFileInfo(Path_XML).Length

                                    'K
                                    NR_Tamanho_XML = NR_Tamanho_XML / 1024

                                    'Grava Campo de Busca
                                    Dim Arq_XML As New FileStream(Path_XML, FileMode.Open, FileAccess.Read)
                                    ' The upper bound Length - 1 yields an array of exactly Length
                                    ' bytes, so a 5000-byte file gives indexes 0 to 4999; one Read
                                    ' call is made into it before the stream is closed.
                                    Dim arrDataXML(Arq_XML.Length - 1) As Byte
                                    Arq_XML.Read(arrDataXML, 0, arrDataXML.Length)
                                    Arq_XML.Close()

                                    'Grava Campo de Busca
                                    .Fields("IM_XML").value = arrDataXML
                                    ' NR_TAMANHO_XML receives the kilobyte text computed above, so
                                    ' a 10240-byte file stores "10".
                                    .Fields("NR_TAMANHO_XML").value = NR_Tamanho_XML
                                End If

                                'Grava DanFe
                                '-----------------------------------------------------------------------------
                                If Trim(Path_DANFe) = "" Then
                                Else
                                    'Le o arquivo de pdf e verifica o seu tamanho
                                    NR_Tamanho_DANFE = My.Computer.FileSystem.GetFileInfo(Path_DANFe).Length

                                    'K
                                    NR_Tamanho_DANFE = NR_Tamanho_DANFE / 1024

                                    'Grava Campo de Busca
                                    Dim Arq_DANFE As New FileStream(Path_DANFe, FileMode.Open, FileAccess.Read)
                                    Dim arrDataDANFE(Arq_DANFE.Length - 1) As Byte
                                    Arq_DANFE.Read(arrDataDANFE, 0, arrDataDANFE.Length)
                                    Arq_DANFE.Close()

                                    'Grava Campo de Busca
                                    .Fields("IM_DANFE").value = arrDataDANFE
                                    .Fields("NR_TAMANHO_DANFE").value = NR_Tamanho_DANFE
                                End If

                        End Select

                        Select Case Nr_Origem
                            ' Only origins 0 and 2 write IM_BOLETO. An origin 0 call without a
                            ' boleto file leaves any boleto already stored in place.
                            Case 0, 2

                                'Grava Boleto
                                '-----------------------------------------------------------------------------
                                If Trim(Path_BOLETO) = "" Then
                                Else
                                    'Le o arquivo de pdf e verifica o seu tamanho
                                    NR_Tamanho_BOLETO = My.Computer.FileSystem.GetFileInfo(Path_BOLETO).Length

                                    'K
                                    NR_Tamanho_BOLETO = NR_Tamanho_BOLETO / 1024

                                    'Grava Campo de Busca
                                    Dim Arq_BOLETO As New FileStream(Path_BOLETO, FileMode.Open, FileAccess.Read)
                                    Dim arrDataBOLETO(Arq_BOLETO.Length - 1) As Byte
                                    Arq_BOLETO.Read(arrDataBOLETO, 0, arrDataBOLETO.Length)
                                    Arq_BOLETO.Close()

                                    'Grava Campo de Busca
                                    .Fields("IM_BOLETO").value = arrDataBOLETO
                                    .Fields("NR_TAMANHO_BOLETO").value = NR_Tamanho_BOLETO
                                End If

                        End Select

                        'Grava Pedido de Cancelamento
                        '--------------------------------------------------------------------------------
                        Select Case Nr_Origem
                            ' Origins 3 and 4 reach this point only with a cancellation file,
                            ' because the empty-paths exit above has already returned otherwise.
                            ' They replace IM_XML with the cancellation document on the matched
                            ' row.
                            Case 3, 4

                                If Trim(Path_XML_Cancela) = "" Then
                                Else

                                    'Grava Indicador de Cancelamento
                                    NR_Tamanho_CANC = My.Computer.FileSystem.GetFileInfo(Path_XML_Cancela).Length

                                    'K
                                    NR_Tamanho_CANC = NR_Tamanho_CANC / 1024


                                    'Grava Cancelamento
                                    Dim Arq_XML_Cancela As New FileStream(Path_XML_Cancela, FileMode.Open, FileAccess.Read)
                                    Dim arrDataCANC(Arq_XML_Cancela.Length - 1) As Byte
                                    Arq_XML_Cancela.Read(arrDataCANC, 0, arrDataCANC.Length)
                                    Arq_XML_Cancela.Close()

                                    'Grava Campos de Busca
                                    .Fields("IM_XML").value = arrDataCANC
                                    .Fields("NR_TAMANHO_XML").value = NR_Tamanho_CANC
                                    ' X_CANCELADO = 1 marks the row as a cancellation, so later
                                    ' origin 0 or 1 calls skip it through the filter on the first
                                    ' storage query.
                                    .Fields("X_CANCELADO").value = 1
                                End If

                        End Select


                        'Update do XML
                        .Update()

                        ' After the main row is saved, origins 0 and 1 that have a cancellation
                        ' file reopen the table filtered on X_CANCELADO = 1. The cancellation then
                        ' lands on its own row and the active row's XML stays intact, so one
                        ' access key can end up with two rows.
                        Select Case Nr_Origem
                            Case 0, 1

                                'Grava Pedido de Cancelamento
                                '--------------------------------------------------------------------------------

                                If Trim(Path_XML_Cancela) = "" Then
                                Else

                                    'Busca Registro
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                                    strSql = "SELECT * FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE (NR_CHAVE_ACESSO = '" & Replace(Nr_Chave_NFE, "'", "''") & "') AND (X_CANCELADO = 1)"
                                    .Open(strSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                                    strSql = String.Empty

                                    'Cria registro caso não exista"
                                    My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gravando Arquivo XML OnLine."

                                    If .RecordCount <= 0 Then
                                        ' A new row starts empty, so every header field is copied
                                        ' again below from the same note row.
                                        .AddNew()
                                    End If

                                    'Grava Campo de perguisa no XML"
                                    .Fields("DS_EMITENTE").Value = Mid(rsDados.Fields("DS_FILIAL").Value, 1, 100)
                                    .Fields("DS_DESTINATARIO").Value = Mid(rsDados.Fields("DS_CLIENTE").Value, 1, 100)
                                    .Fields("DT_EMISSAO").Value = rsDados.Fields("DT_EMISSAO").Value

                                    .Fields("NR_CPFCNPJ_EMITENTE").Value = rsDados.Fields("NR_CPFCNPJ_FILIAL").Value
                                    .Fields("NR_CPFCNPJ_DESTINATARIO").Value = rsDados.Fields("NR_CPFCNPJ_CLIENTE").Value

                                    .Fields("NR_TIPO_ARQUIVO").Value = 0
                                    .Fields("NR_CHAVE_ACESSO").Value = Nr_Chave_NFE
                                    .Fields("NR_DOCUMENTO").Value = rsDados.Fields("NR_DOCUMENTO").Value
                                    .Fields("VL_TOTAL").Value = rsDados.Fields("VL_TOTAL").Value
                                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                                    'Grava Indicador de Cancelamento
                                    NR_Tamanho_CANC = My.Computer.FileSystem.GetFileInfo(Path_XML_Cancela).Length

                                    'K
                                    NR_Tamanho_CANC = NR_Tamanho_CANC / 1024


                                    'Grava Cancelamento
                                    Dim Arq_XML_Cancela As New FileStream(Path_XML_Cancela, FileMode.Open, FileAccess.Read)
                                    ' The cancellation XML is read again here because the origin
                                    ' 3/4 branch above never runs for origins 0 and 1.
                                    Dim arrDataCANC(Arq_XML_Cancela.Length - 1) As Byte
                                    Arq_XML_Cancela.Read(arrDataCANC, 0, arrDataCANC.Length)
                                    Arq_XML_Cancela.Close()

                                    'Grava Campos de Busca
                                    .Fields("IM_XML").value = arrDataCANC
                                    .Fields("NR_TAMANHO_XML").value = NR_Tamanho_CANC
                                    .Fields("X_CANCELADO").value = 1

                                    'Update do XML
                                    .Update()
                                End If

                        End Select

                    End With

                    'Deleta Danfe da Posta do ECF
                    '---------------------------------------------------------------------------
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Danfe_ONLINE.pdf") = True Then
                        ' Only the DANFE in the application folder is deleted, so a later call
                        ' from a form other than the faturamento one will not find this note's
                        ' DANFE there. The copy in Arquivos and the boleto files stay.
                        System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Danfe_ONLINE.pdf")
                    End If
                    If rsXML.State = ADODB.ObjectStateEnum.adStateOpen Then rsXML.Close()
                    rsXML = Nothing
                    ' A caller-supplied connection stays open and remains the caller's to close;
                    ' only the connection opened here is closed.
                    If X_Conexao_Local = True Then cnBanco_XML.Close()
                Else
                    ' A missing lançamento is only reported. Execution continues to the cleanup
                    ' below, and the function still returns True.
                    MsgBox("Lançamento não Localizado para Armazenamento XML!", vbExclamation, My.Application.Info.Title)
                End If
            End With

            'Fecha Tabela
            rsDados.Close()
            rsDados = Nothing

            'Fim de Loading
            Loading_Fim()

            ' True is returned once storage finishes, or after the not-found message; the early
            ' exits above return False.
            Return True

        Catch ex As Exception
            ' The reported message carries the exception text plus this method's name. Since the
            ' Catch has no Return, the function yields False, the Boolean default.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

End Module
