' Gathers point-of-sale helper routines: restoring saved TEF transaction state from XML, recording
' a point of sale's stored payments as a cancellation document, loading customer data when a sale
' closes, wrapping transactions on the shared ADO connection, resolving a per-branch ISS rate,
' writing the TEF client ini file, reading the fiscal printer's serial number and make/model, and
' opening the help file. The database routines share the global connection CnBanco, show progress
' in frm_Principal's status text and pass errors to Trata_Erros. Transacao_Iniciar must run before
' Transacao_Finalizar or Transacao_Cancelar on that connection. The printer routines branch on
' Codigo_Modelo_Impressora and pass space-filled buffers to driver calls.
Imports System.IO
Imports System.Xml.Serialization
Imports Mivorio.Tef
Imports System.Text

Partial Module Procedures

    ''' <summary>
    ''' Rebuilds TefDedicado from Sitef\Transacoes.xml under the application folder. Any failure is
    ''' swallowed without calling Trata_Erros.
    ''' </summary>
    Public Sub Recuperar_Transacoes(ByVal _ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal)
        Dim Stm As StreamReader
        Try
            ' A fresh instance is created first so its runtime type can build the serializer. If
            ' reading or deserializing then fails, TefDedicado keeps this new instance. If CInt
            ' fails on the PDV text, TefDedicado keeps its previous value.
            TefDedicado = New TEF_Dedicado(_ImpressoraECF, CInt(frm_Principal.st_PDV.Text), False)

            Dim xmlSerial As New XmlSerializer(TefDedicado.GetType)
            Stm = New StreamReader(My.Application.Info.DirectoryPath & "\Sitef\Transacoes.xml")
            Dim xmlTextReader As New Xml.XmlTextReader(Stm)
            ' Clearing the resolver stops the reader from fetching external DTDs or entities named
            ' in the file.
            xmlTextReader.XmlResolver = Nothing
            TefDedicado = xmlSerial.Deserialize(xmlTextReader)

            xmlTextReader.Close()
            xmlTextReader = Nothing

            Stm.Close()
            Stm = Nothing
        Catch Erro As Exception
            ' The nested Try ignores a failed close, including when the exception happened before
            ' Stm was assigned.
            Try
                Stm.Close()
                Stm = Nothing
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Cod_PDV must be numeric because it is joined straight into the WHERE clause. A non-numeric
    ''' value exits silently without touching the status text.
    ''' </summary>
    Public Sub Get_Financeiro_Cancelar_Cupom(ByVal Cod_PDV As String)
        If IsNumeric(Cod_PDV) = False Then Exit Sub
        Dim Rst_Registro As ADODB.Recordset = Nothing
        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Financeiro PDV [" & Cod_PDV & "]."

            Rst_Registro = New ADODB.Recordset
            Dim SqlPDV As String = String.Empty
            Dim Ds_Forma_Pagto_ECF As String = String.Empty

            With Rst_Registro
                .ActiveConnection = CnBanco
                ' 3 is the ADO client-side cursor, which gives RecordCount a real row count.
                .CursorLocation = 3
            End With

            SqlPDV = "SELECT CD_FORMA_PAGAMENTO, VL_PAGAMENTO" & _
                     " FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS" & _
                     " WHERE DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS.CD_PDV = " & Cod_PDV

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Registro, SqlPDV)

            SqlPDV = String.Empty

            If Rst_Registro.RecordCount > 0 Then
                While Not Rst_Registro.EOF
                    ' Each stored payment code is mapped to its printer-side payment description
                    ' in the payment-forms table.
                    Ds_Forma_Pagto_ECF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_FORMA_PAGAMENTO_ECF", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Rst_Registro.Fields("CD_FORMA_PAGAMENTO").Value, "", "", False)
                    ' Rows whose mapped description is blank are skipped, so no document line is
                    ' written for payment forms without a printer description.
                    If Trim(Ds_Forma_Pagto_ECF) <> "" Then
                        If Not IsDBNull(Ds_Forma_Pagto_ECF) Then
                            ' Writes one "CFC" document entry per payment, with the row's amount
                            ' and the printer description.
                            frm_Principal.Grava_Demais_Documentos("CFC", Ds_Forma_Pagto_ECF, Rst_Registro.Fields("VL_PAGAMENTO").Value, False, "", "", Ds_Forma_Pagto_ECF, "")
                        End If
                    End If
                    Ds_Forma_Pagto_ECF = Nothing
                    Rst_Registro.MoveNext()
                End While
            End If
            Rst_Registro.Close()
            Rst_Registro = Nothing
            Ds_Forma_Pagto_ECF = Nothing
            SqlPDV = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch Erro As Exception
            Try
                ' State 1 is the ADO open state, so close is only attempted on a recordset that
                ' actually opened.
                If Rst_Registro IsNot Nothing AndAlso Rst_Registro.State = 1 Then Rst_Registro.Close()
            Catch
            End Try
            Rst_Registro = Nothing
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the customer's CPF/CNPJ and address to use when the receipt is closed. A non-numeric
    ''' code exits without querying.
    ''' </summary>
    Public Sub Get_Dados_Cliente_Terminar_Venda(ByVal Cod_Entidade As String)
        If IsNumeric(Cod_Entidade) = False Then Exit Sub
        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando Dados Cliente [" & Cod_Entidade & "]."
            Dim Rst_Registro As New ADODB.Recordset
            Dim Sql As String = ""

            With Rst_Registro
                .ActiveConnection = CnBanco
                .CursorLocation = 3
            End With

            ' The LEFT JOIN keeps the customer row even when no city matches, in which case
            ' DS_CIDADE comes back null.
            Sql = "SELECT DS_ENDERECO, DS_BAIRRO, NR_CPFCNPJ, NR_NUMERO, DS_CIDADE FROM DBO.TBL_ENTIDADES" & _
                  " LEFT JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE" & _
                  " WHERE CD_ENTIDADE = " & Cod_Entidade

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Registro, Sql)

            Sql = String.Empty

            If Rst_Registro.RecordCount > 0 Then
                ' The first branch runs when no CNPJ was entered at the start of the sale and
                ' either CNPJ is blank or the closing CNPJ already equals this customer's.
                ' Example: both blank and the flag False, so the CNPJ and address are filled from
                ' the row.
                If (String.IsNullOrWhiteSpace(Nr_CNPJ_Inicia_Venda_Cupom) OrElse
                    String.IsNullOrWhiteSpace(Nr_CNPJ_Termina_Venda_Cupom) OrElse
                    Rst_Registro.Fields("NR_CPFCNPJ").Value = Nr_CNPJ_Termina_Venda_Cupom) AndAlso
                    Not X_Informou_Nr_CNPJ_Inicio_Venda_Cupom Then

                    Nr_CNPJ_Termina_Venda_Cupom = Rst_Registro.Fields("NR_CPFCNPJ").Value
                    ' The street is cut to its first 30 characters before the comma-joined address
                    ' is built. Example: "Rua A", "10", "Centro", "Cidade" gives "Rua
                    ' A,10,Centro,Cidade".
                    Ds_Endereco_Cliente = String.Format("{0},{1},{2},{3}", Mid(Rst_Registro.Fields("DS_ENDERECO").Value, 1, 30),
                                                                           Rst_Registro.Fields("NR_NUMERO").Value,
                                                                           Rst_Registro.Fields("DS_BAIRRO").Value,
                                                                           Rst_Registro.Fields("DS_CIDADE").Value)

                    Informou_Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Termina_Venda_Cupom

                ElseIf (Not Nr_CNPJ_Inicia_Venda_Cupom.Equals(Nr_CNPJ_Termina_Venda_Cupom)) Then
                    ' When the opening and closing CNPJs differ, only the closing CNPJ is
                    ' replaced. Ds_Endereco_Cliente keeps whatever it held before.
                    Nr_CNPJ_Termina_Venda_Cupom = Rst_Registro.Fields("NR_CPFCNPJ").Value
                    Informou_Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Termina_Venda_Cupom
                End If
            End If
            Rst_Registro.Close()
            Rst_Registro = Nothing
            frm_Principal.st_Status.Text = "Pronto."
            Sql = Nothing

        Catch Erro As Exception
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a transaction on CnBanco. Returns True on success. On failure it tries a rollback,
    ''' reports the error and returns False.
    ''' </summary>
    Public Function Transacao_Iniciar(ByVal Formulario As Form) As Boolean
        Try
            CnBanco.BeginTrans()
            Return True
        Catch Erro As Exception
            Try
                CnBanco.RollbackTrans()
            Catch
            End Try
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Rolls back the open transaction. If that throws, one more rollback is tried and its error
    ''' ignored before the error is reported.
    ''' </summary>
    Public Function Transacao_Cancelar(ByVal Formulario As Form) As Boolean
        Try
            CnBanco.RollbackTrans()
            Return True
        Catch Erro As Exception
            Try
                CnBanco.RollbackTrans()
            Catch
            End Try
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Commits the open transaction. A failed commit is followed by a best-effort rollback, so the
    ''' caller gets False and no pending changes.
    ''' </summary>
    Public Function Transacao_Finalizar(ByVal Formulario As Form) As Boolean
        Try
            CnBanco.CommitTrans()
            Return True
        Catch Erro As Exception
            Try
                CnBanco.RollbackTrans()
            Catch
            End Try
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Sets Aliquota, passed ByRef, to the branch-specific ISS rate for the service, or to
    ''' Vl_Aliquota when no numeric rate is stored. A non-numeric product code leaves Aliquota
    ''' unchanged.
    ''' </summary>
    Public Sub Get_Aliquota_ISS_Vender_Item(ByRef Aliquota As String, ByVal Vl_Aliquota As String, ByVal Cod_Produto As String)
        If IsNumeric(Cod_Produto) = False Then Exit Sub
        Try
            Dim Vl_Retorno As String = "0"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota ISS - Filial."

            Vl_Retorno = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ISS", "TBL_MATERIAIS_SERVICOS_ALIQUOTA_ISS_FILIAL", "CD_SERVICO = " & Cod_Produto & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            ' Any non-numeric lookup result, such as an empty string when no row matches, falls
            ' back to the caller's default rate.
            If IsNumeric(Vl_Retorno) = False Then
                Vl_Retorno = Vl_Aliquota
            End If

            Aliquota = Vl_Retorno

            frm_Principal.st_Status.Text = "Pronto."

        Catch Erro As Exception
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the TEF client ini file only when TEF_Dedicado is enabled and the file is absent. An
    ''' existing file is never overwritten.
    ''' </summary>
    Public Sub Cria_Arquivo_Clisitef()
        Dim Arquivo As StreamWriter
        Try
            If Not File.Exists(My.Application.Info.DirectoryPath & "\CliSiTef.ini") And _
               CBool(X_TEF_Dedicado) = True Then
                ' False means create or truncate rather than append. ASCII keeps the ini
                ' single-byte.
                Arquivo = New StreamWriter(My.Application.Info.DirectoryPath & "\CliSiTef.ini", False, Encoding.ASCII)
                Arquivo.Write("[Geral]")
                Arquivo.Write(vbCrLf)
                Arquivo.Write("TransacoesAdicionaisHabilitadas=3323")
                Arquivo.Write(vbCrLf)
                Arquivo.Write("[PINPADCOMPARTILHADO]")
                Arquivo.Write(vbCrLf)
                Arquivo.Write("Porta=03")
                Arquivo.Write(vbCrLf)
                ' The second line break leaves a blank line before the next section.
                Arquivo.Write(vbCrLf)
                Arquivo.Write("[Cheques]")
                Arquivo.Write(vbCrLf)
                Arquivo.Write("NomeArqCheques=Cheque.ini")
                Arquivo.Close()
                Arquivo = Nothing
            End If
        Catch Erro As Exception
            If Arquivo IsNot Nothing Then Arquivo.Close()
            Arquivo = Nothing
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the printer's manufacturing number into the global Nr_Fabricacao, copies it to the
    ''' clipboard and shows it in a message box.
    ''' </summary>
    Public Sub Get_Serie_ECF()
        Try

            Dim Versao_Firmware As String = Space(20)
            Dim Vl_Retorno As String = Space(108)

            ' Pre-filling with 20 spaces gives the driver calls that write into the string a
            ' buffer of that length.
            Nr_Fabricacao = Space(20)
            frm_Principal.lbl_Produto.Text = "Pesquisando Número de Fabricação do ECF."

            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro 'Pririro
                    'Pririro - Verifica Algumas informações/numero de serie ECF
                    Nr_Fabricacao = ImpressoraECF.Informacao.NumeroSerie

                Case ModeloImpressora.Daruma 'Sweda - Daruma
                    Dim Aux As String
                    Dim Strings_Auxiliar As String = Space(1084)

                    ' The numeric selector picks which value the driver returns into the
                    ' 1084-character buffer, which is then trimmed.
                    Aux = 78
                    iRetorno = rRetornarInformacao_ECF_Daruma(Aux, Strings_Auxiliar)

                    ' For this driver 1 means success; other codes are shown through the driver's
                    ' own message routine.
                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                    Nr_Fabricacao = Trim(Strings_Auxiliar)

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'Urano - Elgin/FiscNet
                    ' The serial number is read as text by name through the FiscNet helper and
                    ' written into Nr_Fabricacao.
                    Urano_ECF.FiscNet_Obtem_Retornos(Nr_Fabricacao, "Obter Numero Fabricacao ECF ", "LeTexto", "NomeTexto", "NumeroSerieECF", 7, True)

                Case ModeloImpressora.Epson 'Epson (Olivetti/Sweda/EB2000/DR700)
                    'Epson - Verifica Algumas informações da impressora
                    'ECF - Verifica Número de Série de ECF (MFD:Memória Fiscal Detalhada)
                    iRetorno = EPSON_Obter_Dados_Impressora(Vl_Retorno)

                    ' This driver reports success as 0, unlike the other branches that expect 1.
                    If iRetorno <> 0 Then
                        Epson_Verifica_iRetorno_Impressora("Obter Numero Fabricacao ECF - EPSON_Obter_Dados_Impressora")
                    End If

                    ' Only the first 20 characters of the 108-character reply are kept as the
                    ' serial number.
                    Nr_Fabricacao = Mid(Vl_Retorno, 1, 20)

                Case ModeloImpressora.ElginX5 'Elgin
                    'Elgin - Verifica Algumas informações da impressora
                    'ECF - Verifica Número de Série de ECF (MFD:Memória Fiscal Detalhada)
                    iRetorno = Elgin_NumeroSerie(Nr_Fabricacao)

                    If iRetorno <> 1 Then
                        Elgin_Verifica_iRetorno_Impressora("Obter Numero Fabricacao ECF - Elgin_NumeroSerie")
                    End If

                Case ModeloImpressora.Sweda 'Sweda
                    'Sweda - Verifica Algumas informações da impressora
                    iRetorno = ECF_NumeroSerieMFD(Nr_Fabricacao)

                    If iRetorno <> 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Obter Numero Fabricacao ECF - ECF_NumeroSerieMFD")
                    End If

                Case ModeloImpressora.PririroUsb 'Pririro Mp 4000 TH, MC +TH
                    ' Nr_Fabricacao is reset to 20 spaces before being passed to the Pririro MFD
                    ' routine.
                    Nr_Fabricacao = Space(20)
                    'Pririro - Verifica Algumas informações/numero de serie ECF
                    iRetorno = Pririro_FI_NumeroSerieMFD(Nr_Fabricacao)

                    If iRetorno <> 1 Then
                        Pririro_Verifica_iRetorno_Impressora("Obter Numero Fabricacao ECF - Pririro_FI_NumeroSerie", False)
                    End If

            End Select

            ' The clipboard copy and message are skipped only when the value is exactly
            ' "EMULADOR". An unmatched printer model leaves 20 spaces, which are still shown.
            If Nr_Fabricacao <> "EMULADOR" Then
                Clipboard.SetText(Nr_Fabricacao)
                MsgBox("NÚMERO DE FABRICAÇÃO DA IMPRESSORA: " & Nr_Fabricacao, MsgBoxStyle.Information, My.Application.Info.Title)
            End If

            frm_Principal.lbl_Produto.Text = "Pronto."

        Catch Erro As Exception
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a make/model text for the configured printer, copies it to the clipboard and shows
    ''' it. Every string is pre-sized with spaces so the driver calls can write into it.
    ''' </summary>
    Public Sub Get_Marca_Modelo_ECF()
        Try

            Dim Marca As String = Space(10)
            Dim Modelo As String = Space(15)
            Dim Tipo As String = Space(20)
            Dim TipoECF As String = Space(7)
            Dim Vl_Retorno As String = String.Empty

            Dim Vl_MFD As String = Space(250)

            Dim str_Marca As String = Space(20)
            Dim str_Modelo As String = Space(20)

            frm_Principal.lbl_Produto.Text = "Pesquisando Marca/Modelo do ECF."

            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro 'Pririro
                    'MFD - Obtém o tipo de impressora
                    iRetorno = Pririro_FI_ModeloImpressora(Marca)

                    ' The driver's reply is prefixed with a fixed make name to form the displayed
                    ' text.
                    Vl_MFD = Marca
                    str_Marca = "PRIRIRO"

                    Vl_MFD = str_Marca & " " & Vl_MFD

                Case ModeloImpressora.Daruma  'Sweda
                    Dim Aux As String
                    Dim Strings_Auxiliar As String = Space(6)

                    Aux = 82
                    iRetorno = rRetornarInformacao_ECF_Daruma(Aux, Strings_Auxiliar)

                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                    Vl_MFD = Trim(Strings_Auxiliar)

                    str_Marca = "DARUMA"
                    ' Known six-character model codes returned by the driver are replaced with
                    ' model names. Any other code is shown as returned.
                    If Vl_MFD = "010053" Then
                        Vl_MFD = "FS600"
                    ElseIf Vl_MFD = "010054" Then
                        Vl_MFD = "FS2100T"
                    ElseIf Vl_MFD = "010058" Then
                        Vl_MFD = "FS600 USB"
                    ElseIf Vl_MFD = "010059" Then
                        Vl_MFD = "FS700 L"
                    ElseIf Vl_MFD = "010060" Then
                        Vl_MFD = "FS700 H"
                    ElseIf Vl_MFD = "010061" Then
                        Vl_MFD = "FS700 M"
                    ElseIf Vl_MFD = "010062" Then
                        Vl_MFD = "MACH 3"
                    ElseIf Vl_MFD = "010063" Then
                        Vl_MFD = "MACH 1"
                    ElseIf Vl_MFD = "010064" Then
                        Vl_MFD = "MACH 2"
                    ElseIf Vl_MFD = "010068" Then
                        Vl_MFD = "FS800i"
                    End If

                    Vl_MFD = str_Marca & " " & Vl_MFD

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'Urano
                    Urano_ECF.FiscNet_Obtem_Retornos(Vl_MFD, "Obter Marca Modelo do ECF ", "LeTexto", "NomeTexto", "Modelo", 7, True)
                    str_Marca = "URANO/ELGIN PADRAO FISCNET"

                    Vl_MFD = str_Marca & " " & Vl_MFD

                Case ModeloImpressora.Epson 'Epson Modelo TM-T20
                    'EPSON - Verifica Algumas informações da impressora
                    iRetorno = EPSON_Obter_Dados_Impressora(Vl_Retorno)

                    If iRetorno <> 0 Then
                        Epson_Verifica_iRetorno_Impressora("Obter Marca Modelo do ECF - EPSON_Obter_Dados_Impressora")
                    End If

                    str_Marca = "EPSON"
                    ' Mid takes up to 79 characters starting at position 60 of the driver's reply.
                    ' A shorter reply yields a shorter or empty model.
                    Vl_MFD = str_Marca & " " & Mid(Vl_Retorno, 60, 79)

                Case ModeloImpressora.ElginX5 'Elgin
                    'MFD - Obtém o tipo de impressora
                    iRetorno = Elgin_MarcaModeloTipoImpressoraMFD(Modelo, Tipo, TipoECF)

                    If iRetorno <> 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Obter Marca Modelo do ECF - Elgin_NumeroSerie")
                    End If

                    ' The fields are joined untrimmed, so any padding the driver leaves between
                    ' them stays in the message.
                    Vl_MFD = Modelo & " " & Tipo & " " & TipoECF

                Case ModeloImpressora.Sweda 'Sweda
                    'MFD - Obtém o tipo de impressora
                    iRetorno = ECF_MarcaModeloTipoImpressoraMFD(Modelo, Tipo, TipoECF)

                    If iRetorno <> 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Obter Marca Modelo do ECF - ECF_NumeroSerieMFD")
                    End If

                    Vl_MFD = Modelo & " " & Tipo & " " & TipoECF

                Case ModeloImpressora.PririroUsb 'Pririro MP 4000 TH, MP2000 TH FI
                    'MFD - Obtém o tipo de impressora
                    iRetorno = Pririro_FI_MarcaModeloTipoImpressoraMFD(str_Marca, str_Modelo, TipoECF)

                    If iRetorno <> 1 Then
                        Pririro_Verifica_iRetorno_Impressora("Pririro_FI_MarcaModeloTipoImpressoraMFD", False)
                    End If

                    ' The Pririro fields come back padded, so they are trimmed before being
                    ' joined.
                    Vl_MFD = "PRIRIRO " & Trim(str_Modelo) & " " & Trim(TipoECF)

            End Select

            ' Vl_MFD starts as 250 spaces, so when no branch matches this test still passes and a
            ' blank model is shown.
            If Vl_MFD <> "" Then
                Clipboard.SetText(Vl_MFD)
                MsgBox("MARCA/MODELO DA IMPRESSORA: " & vbCrLf & Vl_MFD, MsgBoxStyle.Information, My.Application.Info.Title)
            End If

            frm_Principal.lbl_Produto.Text = "Pronto."

        Catch Erro As Exception
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Ajuda_PDV.chm from the application folder with its associated viewer, or shows a
    ''' notice when the file does not exist.
    ''' </summary>
    Public Sub Ajuda()
        Try
            If Not File.Exists(My.Application.Info.DirectoryPath & "\Ajuda_PDV.chm") Then
                MsgBox("Ajuda do Sistema não Localizado!", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub

            End If
            ' Process.Start on a document path launches whatever program the system associates
            ' with .chm files.
            Process.Start(My.Application.Info.DirectoryPath & "\Ajuda_PDV.chm")
        Catch Erro As Exception
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

End Module
