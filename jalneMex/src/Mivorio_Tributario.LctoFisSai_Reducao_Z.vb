' Exports one Reducao Z entry, chosen by its launch code, from the source database read through
' ADODB on CnBanco. It either sends the data as XML to a SOAP web service or writes it as rows
' into destination tables through ConexaoBancoDadosFireBird. Four stages run in fixed order: the
' printer, the Reducao Z header, the ICMS totals per rate, and the ISSQN totals per rate. The
' totals stages reuse the origin key that the header stage builds. In database mode they also look
' up the header row stored under that key. In web service mode the key returned by the service is
' written back to the source table.
Imports System.Math
Imports System.Drawing.Printing
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared


Partial Public Class Mivorio_Tributario

    '//////////////////////////////////////////////////////////////////////////////
    '//TRIBUTÁRIO
#Region " Exportação de Dados "

#Region " Lançamentos Fiscais de Saídas - REDUCAO Z"

    ''' <summary>
    ''' Cd_Lancamento selects the rows in every source view. X_Integracao_WebService chooses, at
    ''' each stage, between XML output and direct inserts or updates. X_Exportacao_Unica only
    ''' decides whether a message box is shown after the web service accepts the data. The method
    ''' uses CnBanco, ConexaoBancoDadosFireBird, st_Status and the shared timing fields along the
    ''' way, so the connections and the form status control must be ready before it is called.
    ''' </summary>
    Public Sub LctoFisSai_Reducao_Z(ByVal Cd_Lancamento As Integer, _
                                     ByVal X_Exportacao_Unica As Boolean, _
                                     ByVal X_Integracao_WebService As Boolean)

        ' The writer is created before the Try, so a failure to create redz.xml under the
        ' WsMivorio folder of the application directory reaches the caller rather than the Catch
        ' below. The file is created in both modes, but only the web service branch fills it past
        ' the root element and reads it back.
        Dim ObjXML As New System.Xml.XmlTextWriter(My.Application.Info.DirectoryPath & _
                                                   "\WsMivorio\redz.xml", System.Text.Encoding.UTF8)

        ' Holds the web service reply. It stays empty unless the service was called, and the web
        ' service error report in the Catch appends it.
        Dim Ds_Erro As String = ""
        ' The four recordsets are declared outside the Try and start as Nothing, so the Catch can
        ' test and close whichever ones were opened before a failure.
        Dim AdoRs_Impressora As ADODB.Recordset = Nothing
        Dim AdoRs_Reducao_Z As ADODB.Recordset = Nothing
        Dim AdoRs_Reducao_Z_TotaisICMS As ADODB.Recordset = Nothing
        Dim AdoRs_Reducao_Z_TotaisISSQN As ADODB.Recordset = Nothing

        Libera_Memoria()

        ' Start stamp kept in a shared field. Only the Catch reads it, to log how long a failed
        ' export ran.
        t_inicioArquivo = Now

        Try

            Dim Doc As New System.Xml.XmlDocument
            Dim strSQL As String = ""
            ' Per-stage row counters that number the ITEM attribute of each totals element in the
            ' XML, starting at 1 for the first row of each stage.
            Dim Item_Lcto_Totais_ICMS As Long = 0
            Dim Item_Lcto_Totais_ISSQN As Long = 0
            ' Origin key shared by all later stages. It keeps "0" unless the header view returns a
            ' row, and the totals stages use whatever value it holds.
            Dim X_Chave_Origem As String = "0"
            ' Destination printer code, assigned in both branches of the printer stage before it
            ' becomes the @CODIGOIMPRESSORAFISCAL parameter.
            Dim Str_Chave_Impressora As String
            '17/11/2020
            Dim Cd_Chave_Reducao_Z_CHAVE As Long = 0


            st_Status.Text = "Aguarde... Gerando Impressoras."
            ' DoEvents lets the form repaint the status text while this long-running method holds
            ' the UI thread. It also processes any other pending UI events at this point.
            Application.DoEvents()

            ' The root element and its two attributes are opened here and closed only after the
            ' ISSQN stage, so every stage's elements nest inside this one root.
            ObjXML.WriteStartDocument()
            ObjXML.WriteStartElement("MIVORIOEMPRESARIAL")
            ObjXML.WriteAttributeString("ID", "INTEGRACAO")
            ObjXML.WriteAttributeString("VERSAO", "1.0")

            AdoRs_Impressora = New ADODB.Recordset
            AdoRs_Impressora.ActiveConnection = CnBanco
            ' A client-side cursor is what makes RecordCount report the real row count that the
            ' check below relies on. ADO serves client-side cursors as static, whatever cursor
            ' type Open asks for.
            AdoRs_Impressora.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Cd_Lancamento is an Integer, so concatenating it into the filter always yields a
            ' plain number in the WHERE clause.
            strSQL = "SELECT * " & _
                     "FROM DBO.SEL_EXPORTAR_MIVORIO_REDUCAO_Z_IMPRESSORAS " & _
                     "WHERE CD_LANCAMENTO = " & Cd_Lancamento

            AdoRs_Impressora.Open(strSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            strSQL = String.Empty
            ' Only the current, first row of the printer view is exported. With no rows the whole
            ' printer stage is skipped and the method moves straight on to the header.
            If AdoRs_Impressora.RecordCount > 0 Then

                ' In web service mode the printer becomes an IMPRESSORAFISCAL element for the
                ' service to process. Otherwise the printer row is looked up in the destination
                ' and then inserted or updated directly.
                If X_Integracao_WebService Then

                    ObjXML.WriteStartElement("IMPRESSORAFISCAL")
                    ObjXML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    ObjXML.WriteElementString("CODIGOESTAB", AdoRs_Impressora.Fields("CD_FILIAL_MIVORIO").Value)
                    ObjXML.WriteElementString("CODIGOIMPRESSORAFISCAL", AdoRs_Impressora.Fields("CD_IMPRESSORA").Value)
                    ' The XML path cuts the description to its first 50 characters and the serial
                    ' number to 20 through Mid. The database path below passes both fields whole.
                    ObjXML.WriteElementString("DESCRIMPRESSORAFISCAL", Mid(AdoRs_Impressora.Fields("DS_IMPRESSORA").Value, 1, 50))
                    ObjXML.WriteElementString("NUMEROSERIE", Mid(AdoRs_Impressora.Fields("NR_SERIE").Value, 1, 20))
                    ' The fixed type, increment, payment-detail and model values are the same
                    ' literals the database path passes as parameters, so both modes send
                    ' identical constants.
                    ObjXML.WriteElementString("TIPOIMPRESSORAFISCAL", "2D")
                    '17/11/2020
                    ObjXML.WriteElementString("INCREMENTOREDUCAOZ", "0")

                    ObjXML.WriteElementString("DETALHAFORMAPGTO", "0")
                    ObjXML.WriteElementString("NRCAIXA", AdoRs_Impressora.Fields("NR_CAIXA").Value)
                    ObjXML.WriteElementString("CDMODELO", "2D")
                    ' Closes IMPRESSORAFISCAL, leaving the printer element directly under the root
                    ' before the header element follows.
                    ObjXML.WriteEndElement()

                Else

                    '1 - INSERINDO IMPRESSORA
                    strSQL = "SELECT * " & _
                             "FROM IMPRESSORAFISCAL " & _
                             "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " & _
                             "NUMEROSERIE = '" & Replace(AdoRs_Impressora.Fields("NR_SERIE").Value & "", "'", "''") & "' AND " & _
                             "CODIGOESTAB = " & AdoRs_Impressora.Fields("CD_FILIAL_MIVORIO").Value

                    'Ver colocando o campo CODIGO IMPRESSORA FISCAL
                    Dim AdapterECF As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(strSQL)

                    ' Both branches below assign this before the parameter list reads it, so no
                    ' value from an earlier stage can reach the command.
                    Str_Chave_Impressora = String.Empty

                    Dim DataSetECF As New DataSet()
                    ' FillSchema before Fill makes the DataTable carry the destination column
                    ' definitions even when the lookup returns no row. This same table is handed
                    ' to every AdicionarParametro call of the stage.
                    AdapterECF.FillSchema(DataSetECF, SchemaType.Source, "IMPRESSORAFISCAL")
                    AdapterECF.Fill(DataSetECF, "IMPRESSORAFISCAL")
                    Dim TableECF As DataTable = DataSetECF.Tables("IMPRESSORAFISCAL")

                    ' No printer with this company, serial number and establishment means an
                    ' INSERT, and any match switches to an UPDATE. The search is by serial number,
                    ' while the UPDATE below matches by printer code.
                    If TableECF.Rows.Count <= 0 Then
                        strSQL = "INSERT INTO IMPRESSORAFISCAL " & _
                                 "( CODIGOEMPRESA," & _
                                 "  CODIGOIMPRESSORAFISCAL," & _
                                 "  CODIGOESTAB," & _
                                 "  DESCRIMPRESSORAFISCAL," & _
                                 "  NUMEROSERIE," & _
                                 "  TIPOIMPRESSORAFISCAL," & _
                                 "  INCREMENTOREDUCAOZ," & _
                                 "  DETALHAFORMAPGTO," & _
                                 "  NRCAIXA," & _
                                 "  CDMODELO)" &
                                 "VALUES " & _
                                 "                       (@CODIGOEMPRESA, @CODIGOIMPRESSORAFISCAL, @CODIGOESTAB, @DESCRIMPRESSORAFISCAL, @NUMEROSERIE, @TIPOIMPRESSORAFISCAL, @INCREMENTOREDUCAOZ, @DETALHAFORMAPGTO, @NRCAIXA, @CDMODELO)"

                        ' For a new printer, the code comes from Get_Max_ECF_Firebird for the
                        ' company and establishment, and is used as the key of the inserted row.
                        Str_Chave_Impressora = Get_Max_ECF_Firebird(Codigo_Empresa_Mivorio_Tributario, _
                                                                     AdoRs_Impressora.Fields("CD_FILIAL_MIVORIO").Value)

                    Else
                        ' Every column is set from the parameters, including the three key
                        ' columns. Since those parameters equal the WHERE values, the row's key
                        ' stays the same.
                        strSQL = "UPDATE IMPRESSORAFISCAL SET " & _
                                 "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                 "CODIGOIMPRESSORAFISCAL = @CODIGOIMPRESSORAFISCAL, " & _
                                 "CODIGOESTAB = @CODIGOESTAB, " & _
                                 "DESCRIMPRESSORAFISCAL = @DESCRIMPRESSORAFISCAL, " & _
                                 "NUMEROSERIE = @NUMEROSERIE, " & _
                                 "TIPOIMPRESSORAFISCAL = @TIPOIMPRESSORAFISCAL, " & _
                                 "INCREMENTOREDUCAOZ = @INCREMENTOREDUCAOZ, " & _
                                 "DETALHAFORMAPGTO = @DETALHAFORMAPGTO, " & _
                                 "NRCAIXA = @NRCAIXA, " & _
                                 "CDMODELO = @CDMODELO " & _
                                 "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " & _
                                 "CODIGOIMPRESSORAFISCAL = @CODIGOIMPRESSORAFISCAL AND " & _
                                 "CODIGOESTAB = @CODIGOESTAB"

                        ' For an existing printer, the code comes from Get_Chave_ECF_Firebird by
                        ' company, establishment and serial number. The UPDATE's WHERE therefore
                        ' targets the printer the serial-number search found.
                        Str_Chave_Impressora = Get_Chave_ECF_Firebird(Codigo_Empresa_Mivorio_Tributario, _
                                                                       AdoRs_Impressora.Fields("CD_FILIAL_MIVORIO").Value, _
                                                                       AdoRs_Impressora.Fields("NR_SERIE").Value)
                    End If

                    ' One command object serves either statement. Both texts use the same ten
                    ' parameter names, so the single parameter list below fits whichever text was
                    ' chosen.
                    Dim cmdECF As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(strSQL)

                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, TableECF)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@CODIGOIMPRESSORAFISCAL", Str_Chave_Impressora, TableECF)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@CODIGOESTAB", AdoRs_Impressora.Fields("CD_FILIAL_MIVORIO").Value, TableECF)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@DESCRIMPRESSORAFISCAL", AdoRs_Impressora.Fields("DS_IMPRESSORA").Value, TableECF)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@NUMEROSERIE", AdoRs_Impressora.Fields("NR_SERIE").Value, TableECF)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@TIPOIMPRESSORAFISCAL", "2D", TableECF)

                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@DETALHAFORMAPGTO", "0", TableECF)

                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@INCREMENTOREDUCAOZ", "0", TableECF)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@NRCAIXA", AdoRs_Impressora.Fields("NR_CAIXA").Value, TableECF)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdECF, "@CDMODELO", "2D", TableECF)

                    '2 - EXECUTADO
                    ConexaoBancoDadosFireBird.ExecutarComando(cmdECF)

                End If

            End If
            ' Closed and released as soon as the stage ends, so the Catch's IsNot Nothing test
            ' skips it if a later stage fails.
            AdoRs_Impressora.Close()
            AdoRs_Impressora = Nothing


            '****************************************************************************
            st_Status.Text = "Aguarde... Gerando dados da Redução Z."
            Application.DoEvents()


            AdoRs_Reducao_Z = New ADODB.Recordset
            AdoRs_Reducao_Z.ActiveConnection = CnBanco
            AdoRs_Reducao_Z.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            strSQL = "SELECT * " & _
                     "FROM DBO.SEL_EXPORTAR_MIVORIO_REDUCAO_Z " & _
                     "WHERE CD_LANCAMENTO = " & Cd_Lancamento

            AdoRs_Reducao_Z.Open(strSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            strSQL = String.Empty

            ' As with the printer, only the first header row is read. An empty result leaves
            ' X_Chave_Origem at "0" and skips the header, but the ICMS and ISSQN stages still run.
            If AdoRs_Reducao_Z.RecordCount > 0 Then

                ' The origin key is built from the launch code, so launch 125 gives QEMP_REDZ_125.
                ' Reruns for the same launch produce the same key, and that is what makes the
                ' lookup below choose UPDATE instead of inserting a second header.
                X_Chave_Origem = "QEMP_REDZ_" & AdoRs_Reducao_Z.Fields("CD_LANCAMENTO").Value

                If X_Integracao_WebService Then

                    ObjXML.WriteStartElement("REDUCAO_Z")
                    ObjXML.WriteElementString("CHAVEORIGEM", X_Chave_Origem)
                    ObjXML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    ' CStr on a DBNull field throws, so a null in any of these text fields ends
                    ' the export in the Catch.
                    ObjXML.WriteElementString("CODIGOESTAB", CStr(AdoRs_Reducao_Z.Fields("CD_FILIAL_MIVORIO").Value))
                    ObjXML.WriteElementString("CODIGOIMPRESSORAFISCAL", CStr(AdoRs_Reducao_Z.Fields("CD_IMPRESSORA").Value))
                    ' The movement date is sent as CStr renders it, which follows the current
                    ' culture's date format.
                    ObjXML.WriteElementString("DATALCTOFIS", CStr(AdoRs_Reducao_Z.Fields("DT_MOVIMENTO").Value))
                    ObjXML.WriteElementString("CUPOMINICIAL", CStr(AdoRs_Reducao_Z.Fields("NR_DOCUMENTO_INICIAL").Value))
                    ObjXML.WriteElementString("CUPOMFINAL", CStr(AdoRs_Reducao_Z.Fields("NR_DOCUMENTO_FINAL").Value))
                    ObjXML.WriteElementString("CONTADORREDUCAOZ", CStr(AdoRs_Reducao_Z.Fields("NR_CONTADOR_REDUCAO_Z").Value))
                    ObjXML.WriteElementString("CONTADORREINICIOOPERACAO", CStr(AdoRs_Reducao_Z.Fields("NR_CONTADOR_REINICIO").Value))
                    ' Each amount is formatted with two decimals and any comma becomes a dot:
                    ' 1234.5 gives "1234,50" on a comma-decimal culture and then "1234.50". The
                    ' "0.00" pattern has no group separator, so the decimal comma is the only one
                    ' replaced. CDbl on a null value throws into the Catch.
                    ObjXML.WriteElementString("TOTALBRUTO", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_BRUTO").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("TOTALGERAL", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_GERAL").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VENDALIQUIDA", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_VENDA_LIQUIDA").Value), ("0.00")), ",", "."))

                    ObjXML.WriteElementString("VALORSUBTRIBUTICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_SUBSTITUICAO_TRIBUTARIA").Value), ("0.00")), ",", "."))

                    ObjXML.WriteElementString("VALORISENTOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_ISENTO").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORNAOINCIDENCIAICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_NAO_INCIDENCIA").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORCANCELADOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_CANCELADO").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORDESCONTOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_DESCONTO").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORACRESCIMOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_ACRESCIMO").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORSUBTRIBUTISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_SUBSTITUICAO_TRIBUTARIA").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORISENTOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_ISENTO").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORNAOINCIDENCIAISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_NAO_ICIDENCIA").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORCANCELADOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_CANCELADO").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORDESCONTOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_DESCONTO").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("VALORACRESCIMOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_ACRESCIMO").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("OPNAOFIS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("OPNAOFISCANC", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS_CANCELADAS").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("OPNAOFISDESC", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS_DESCONTOS").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("OPNAOFISACRES", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS_ACRESCIMOS").Value), ("0.00")), ",", "."))
                    ObjXML.WriteElementString("TOTALIOF", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS_IOF").Value), ("0.00")), ",", "."))

                    ' A null observation still produces an OBSERVREDUCAOZ element, just empty, so
                    ' the header element always carries it.
                    If Not IsDBNull(AdoRs_Reducao_Z.Fields("DS_OBS").Value) Then
                        ObjXML.WriteElementString("OBSERVREDUCAOZ", CStr(AdoRs_Reducao_Z.Fields("DS_OBS").Value))
                    Else
                        ObjXML.WriteElementString("OBSERVREDUCAOZ", "")
                    End If

                    ' Closes REDUCAO_Z, so the totals elements written next become its siblings
                    ' under the root.
                    ObjXML.WriteEndElement()
                Else

                    '1 - INSERINDO Reducao_Z
                    strSQL = "SELECT * " & _
                             "FROM LCTOFISSAIREDUCAOZ " & _
                             "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " & _
                             "CHAVEORIGEM = '" & X_Chave_Origem & "'"

                    'Ver colocando o campo CODIGO IMPRESSORA FISCAL
                    Dim Adapter As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(strSQL)

                    Dim DataSetReducaoZ As New DataSet()
                    ' As in the printer stage, the schema is loaded first so the table handed to
                    ' AdicionarParametro has the destination columns even when no header row
                    ' exists yet.
                    Adapter.FillSchema(DataSetReducaoZ, SchemaType.Source, "LCTOFISSAIREDUCAOZ")
                    Adapter.Fill(DataSetReducaoZ, "LCTOFISSAIREDUCAOZ")
                    Dim TableReducaoZ As DataTable = DataSetReducaoZ.Tables("LCTOFISSAIREDUCAOZ")

                    ' The lookup is by company and origin key only. A rerun for the same launch
                    ' therefore finds the row from the earlier run and updates it instead of
                    ' adding another.
                    If TableReducaoZ.Rows.Count <= 0 Then
                        strSQL = "INSERT INTO LCTOFISSAIREDUCAOZ " & _
                                 "( CODIGOREDUCAOZ," & _
                                 "  CODIGOEMPRESA," & _
                                 "  CHAVEORIGEM," & _
                                 "  CODIGOESTAB," & _
                                 "  CODIGOIMPRESSORAFISCAL," & _
                                 "  DATAHORALCTOREDZ," & _
                                 "  ORIGEMDADO," & _
                                 "  CODIGOUSUARIO," & _
                                 "  DATALCTOFIS," & _
                                 "  CUPOMINICIAL," & _
                                 "  CUPOMFINAL," & _
                                 "  CONTADORREDUCAOZ," & _
                                 "  CONTADORREINICIOOPERACAO," & _
                                 "  TOTALBRUTO," & _
                                 "  TOTALGERAL," & _
                                 "  VENDALIQUIDA," & _
                                 "  VALORSUBTRIBUTICMS," & _
                                 "  VALORISENTOICMS," & _
                                 "  VALORNAOINCIDENCIAICMS," & _
                                 "  VALORCANCELADOICMS," & _
                                 "  VALORDESCONTOICMS," & _
                                 "  VALORACRESCIMOICMS," & _
                                 "  VALORSUBTRIBUTISSQN," & _
                                 "  VALORISENTOISSQN," & _
                                 "  VALORNAOINCIDENCIAISSQN," & _
                                 "  VALORCANCELADOISSQN," & _
                                 "  VALORDESCONTOISSQN," & _
                                 "  VALORACRESCIMOISSQN," & _
                                 "  OPNAOFIS," & _
                                 "  OPNAOFISCANC," & _
                                 "  OPNAOFISDESC," & _
                                 "  OPNAOFISACRES," & _
                                 "  TOTALIOF," & _
                                 "  OBSERVREDUCAOZ)" & _
                                 "VALUES " & _
                                 "                         (@CODIGOREDUCAOZ, @CODIGOEMPRESA, @CHAVEORIGEM, @CODIGOESTAB, @CODIGOIMPRESSORAFISCAL, @DATAHORALCTOREDZ, @ORIGEMDADO, @CODIGOUSUARIO, @DATALCTOFIS, @CUPOMINICIAL, @CUPOMFINAL, @CONTADORREDUCAOZ, @CONTADORREINICIOOPERACAO, @TOTALBRUTO, @TOTALGERAL, @VENDALIQUIDA, @VALORSUBTRIBUTICMS, @VALORISENTOICMS, @VALORNAOINCIDENCIAICMS, @VALORCANCELADOICMS, @VALORDESCONTOICMS, @VALORACRESCIMOICMS, @VALORSUBTRIBUTISSQN, @VALORISENTOISSQN, @VALORNAOINCIDENCIAISSQN, @VALORCANCELADOISSQN, @VALORDESCONTOISSQN, @VALORACRESCIMOISSQN, @OPNAOFIS, @OPNAOFISCANC, @OPNAOFISDESC, @OPNAOFISACRES, @TOTALIOF, @OBSERVREDUCAOZ)"
                    Else
                        ' The UPDATE rewrites every column except CODIGOREDUCAOZ, so a header
                        ' keeps the code it was given on insert. CODIGOUSUARIO, DATAHORALCTOREDZ
                        ' and ORIGEMDADO are restamped on every run.
                        strSQL = "UPDATE LCTOFISSAIREDUCAOZ SET " & _
                                 "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                 "CHAVEORIGEM = @CHAVEORIGEM, " & _
                                 "CODIGOESTAB = @CODIGOESTAB, " & _
                                 "CODIGOIMPRESSORAFISCAL = @CODIGOIMPRESSORAFISCAL, " & _
                                 "DATALCTOFIS = @DATALCTOFIS, " & _
                                 "CUPOMINICIAL = @CUPOMINICIAL, " & _
                                 "CUPOMFINAL = @CUPOMFINAL, " & _
                                 "CONTADORREDUCAOZ = @CONTADORREDUCAOZ, " & _
                                 "CONTADORREINICIOOPERACAO = @CONTADORREINICIOOPERACAO, " & _
                                 "TOTALBRUTO = @TOTALBRUTO, " & _
                                 "TOTALGERAL = @TOTALGERAL, " & _
                                 "VENDALIQUIDA = @VENDALIQUIDA, " & _
                                 "VALORSUBTRIBUTICMS = @VALORSUBTRIBUTICMS, " & _
                                 "VALORISENTOICMS = @VALORISENTOICMS, " & _
                                 "VALORNAOINCIDENCIAICMS = @VALORNAOINCIDENCIAICMS, " & _
                                 "VALORCANCELADOICMS = @VALORCANCELADOICMS, " & _
                                 "VALORDESCONTOICMS = @VALORDESCONTOICMS, " & _
                                 "VALORACRESCIMOICMS = @VALORACRESCIMOICMS, " & _
                                 "VALORSUBTRIBUTISSQN = @VALORSUBTRIBUTISSQN, " & _
                                 "VALORISENTOISSQN = @VALORISENTOISSQN, " & _
                                 "VALORNAOINCIDENCIAISSQN = @VALORNAOINCIDENCIAISSQN, " & _
                                 "VALORCANCELADOISSQN = @VALORCANCELADOISSQN, " & _
                                 "VALORDESCONTOISSQN = @VALORDESCONTOISSQN, " & _
                                 "VALORACRESCIMOISSQN = @VALORACRESCIMOISSQN, " & _
                                 "OPNAOFIS = @OPNAOFIS, " & _
                                 "OPNAOFISCANC = @OPNAOFISCANC, " & _
                                 "OPNAOFISDESC = @OPNAOFISDESC, " & _
                                 "OPNAOFISACRES = @OPNAOFISACRES, " & _
                                 "TOTALIOF = @TOTALIOF, " & _
                                 "CODIGOUSUARIO = @CODIGOUSUARIO, " & _
                                 "DATAHORALCTOREDZ = @DATAHORALCTOREDZ, " & _
                                 "ORIGEMDADO = @ORIGEMDADO, " & _
                                 "OBSERVREDUCAOZ = @OBSERVREDUCAOZ " & _
                                 "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVEORIGEM = @CHAVEORIGEM"

                    End If

                    Dim cmdReducaoZ As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(strSQL)

                    ' CLIENTE TEM QUE PASSAR A RODAR O INTEGRADOR TANTAS VEZES COMO TIVER LANÇAMENTOS PARA AS REDUÇÕES Z, INICIALMENTE NÃO ESTAVA ASSIM

                    Cd_Chave_Reducao_Z_CHAVE = Get_Max_Lcto_Fis_Sai_Red_Z_Firebird(Codigo_Empresa_Mivorio_Tributario, _
                                                                                                   AdoRs_Reducao_Z.Fields("CD_FILIAL_MIVORIO").Value)

                    ' Get_Max_Lcto_Fis_Sai_Red_Z_Firebird is called in both cases, but its result
                    ' becomes a parameter only for the INSERT, the one statement that names
                    ' @CODIGOREDUCAOZ. The totals stages fetch the code again by origin key rather
                    ' than using this variable's value.
                    If TableReducaoZ.Rows.Count <= 0 Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CODIGOREDUCAOZ", Cd_Chave_Reducao_Z_CHAVE, TableReducaoZ)
                    End If

                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CHAVEORIGEM", X_Chave_Origem, TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CODIGOESTAB", AdoRs_Reducao_Z.Fields("CD_FILIAL_MIVORIO").Value, TableReducaoZ)

                    ' The printer code is looked up again by company, establishment and the
                    ' header's own NR_SERIE. This links the header to the printer row that the
                    ' first stage found or created by the same serial.
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CODIGOIMPRESSORAFISCAL", Get_Chave_ECF_Firebird(Codigo_Empresa_Mivorio_Tributario, _
                                                                                                                                AdoRs_Reducao_Z.Fields("CD_FILIAL_MIVORIO").Value, _
                                                                                                                                AdoRs_Reducao_Z.Fields("NR_SERIE").Value), TableReducaoZ)

                    ' Unlike the XML path, the date, coupon numbers and counters are passed as raw
                    ' field values rather than converted to strings.
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@DATALCTOFIS", AdoRs_Reducao_Z.Fields("DT_MOVIMENTO").Value, TableReducaoZ)

                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CUPOMINICIAL", AdoRs_Reducao_Z.Fields("NR_DOCUMENTO_INICIAL").Value, TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CUPOMFINAL", AdoRs_Reducao_Z.Fields("NR_DOCUMENTO_FINAL").Value, TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CONTADORREDUCAOZ", AdoRs_Reducao_Z.Fields("NR_CONTADOR_REDUCAO_Z").Value, TableReducaoZ)

                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CONTADORREINICIOOPERACAO", AdoRs_Reducao_Z.Fields("NR_CONTADOR_REINICIO").Value, TableReducaoZ)
                    ' Amounts are passed as dot-decimal strings built exactly as in the XML path,
                    ' not as numeric values.
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@TOTALBRUTO", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_BRUTO").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@TOTALGERAL", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_GERAL").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VENDALIQUIDA", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_VENDA_LIQUIDA").Value), ("0.00")), ",", "."), TableReducaoZ)

                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORSUBTRIBUTICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_SUBSTITUICAO_TRIBUTARIA").Value), ("0.00")), ",", "."), TableReducaoZ)

                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORISENTOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_ISENTO").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORNAOINCIDENCIAICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_NAO_INCIDENCIA").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORCANCELADOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_CANCELADO").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORDESCONTOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_DESCONTO").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORACRESCIMOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ICMS_ACRESCIMO").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORSUBTRIBUTISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_SUBSTITUICAO_TRIBUTARIA").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORISENTOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_ISENTO").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORNAOINCIDENCIAISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_NAO_ICIDENCIA").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORCANCELADOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_CANCELADO").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORDESCONTOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_DESCONTO").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@VALORACRESCIMOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_ISSQN_ACRESCIMO").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@OPNAOFIS", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@OPNAOFISCANC", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS_CANCELADAS").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@OPNAOFISDESC", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS_DESCONTOS").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@OPNAOFISACRES", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS_ACRESCIMOS").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@TOTALIOF", Replace(Format(CDbl(AdoRs_Reducao_Z.Fields("VL_TOTAL_OPERACAO_NAO_FISCAIS_IOF").Value), ("0.00")), ",", "."), TableReducaoZ)
                    ' A user code of 0, the Dt_Servidor value and an origin value of 3 are stamped
                    ' on every insert and update of the header.
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@CODIGOUSUARIO", 0, TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@DATAHORALCTOREDZ", Dt_Servidor, TableReducaoZ)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@ORIGEMDADO", 3, TableReducaoZ)

                    ' A null observation is stored as a database null here, whereas the XML path
                    ' writes an empty element.
                    If Not IsDBNull(AdoRs_Reducao_Z.Fields("DS_OBS").Value) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@OBSERVREDUCAOZ", AdoRs_Reducao_Z.Fields("DS_OBS").Value, TableReducaoZ)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZ, "@OBSERVREDUCAOZ", DBNull.Value, TableReducaoZ)
                    End If

                    '2 - EXECUTADO
                    ConexaoBancoDadosFireBird.ExecutarComando(cmdReducaoZ)

                End If

            End If

            ' Closed and released on success so the Catch skips it. A failure inside this stage
            ' leaves it open for the Catch to close.
            AdoRs_Reducao_Z.Close()
            AdoRs_Reducao_Z = Nothing

            '****************************************************************************


            st_Status.Text = "Aguarde... Gerando dados da Redução Z Totais ICMS."
            Application.DoEvents()


            AdoRs_Reducao_Z_TotaisICMS = New ADODB.Recordset
            AdoRs_Reducao_Z_TotaisICMS.ActiveConnection = CnBanco
            AdoRs_Reducao_Z_TotaisICMS.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Rates whose ICMS base is zero or negative are filtered out in the query, so they
            ' produce neither an XML element nor a destination row.
            strSQL = "SELECT * " & _
                     "FROM DBO.SEL_EXPORTAR_MIVORIO_REDUCAO_Z_TOTAIS_ICMS " & _
                     "WHERE CD_LANCAMENTO = " & Cd_Lancamento & _
                     " AND VL_BASE_ICMS > 0 "


            AdoRs_Reducao_Z_TotaisICMS.Open(strSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            strSQL = String.Empty

            If AdoRs_Reducao_Z_TotaisICMS.RecordCount > 0 Then

                ' The RecordCount test keeps MoveFirst from being called on an empty recordset,
                ' where ADO raises an error.
                AdoRs_Reducao_Z_TotaisICMS.MoveFirst()
                Do Until AdoRs_Reducao_Z_TotaisICMS.EOF

                    ' The counter rises for every row in both modes, but only the XML path reads
                    ' it. With rows at 7 and 18, the elements carry ITEM 1 and ITEM 2.
                    Item_Lcto_Totais_ICMS = Item_Lcto_Totais_ICMS + 1

                    If X_Integracao_WebService Then

                        ' Each rate gets its own REDUCAOZTOTAISICMS wrapper holding one TOTAISICMS
                        ' child. Both are closed before the next row, so each rate forms a
                        ' separate sibling element under the root.
                        ObjXML.WriteStartElement("REDUCAOZTOTAISICMS")
                        ObjXML.WriteAttributeString("ITEM", CStr(Item_Lcto_Totais_ICMS))
                        ObjXML.WriteStartElement("TOTAISICMS")
                        ObjXML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        ObjXML.WriteElementString("CHAVEORIGEM", X_Chave_Origem)
                        ObjXML.WriteElementString("ALIQICMS", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisICMS.Fields("NR_ALIQUOTA").Value), ("0.00")), ",", "."))
                        ObjXML.WriteElementString("BASECALCULOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisICMS.Fields("VL_BASE_ICMS").Value), ("0.00")), ",", "."))
                        ObjXML.WriteElementString("VALORICMS", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisICMS.Fields("VL_ICMS").Value), ("0.00")), ",", "."))
                        ObjXML.WriteEndElement()

                        ObjXML.WriteEndElement()

                    Else

                        'Verificando a chave do lancamento
                        Cd_Chave_Reducao_Z_CHAVE = Get_Chave_Lcto_Fis_Sai_Red_Z_Firebird(X_Chave_Origem, _
                                                                                          Codigo_Empresa_Mivorio_Tributario)

                        ' The header code is fetched again by origin key on every row, so this
                        ' stage depends on the header stage having stored its row under
                        ' X_Chave_Origem first. The rate is embedded as a dot-decimal literal: 18
                        ' gives ALIQICMS = 18.00, so rows match by rate to two decimals.
                        strSQL = "SELECT * " & _
                                 "FROM LCTOFISSAIREDUCAOZICMS " & _
                                 "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " & _
                                 "CODIGOREDUCAOZ = " & Cd_Chave_Reducao_Z_CHAVE & " AND " & _
                                 "ALIQICMS = " & Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisICMS.Fields("NR_ALIQUOTA").Value), ("0.00")), ",", ".")

                        Dim Adapter As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(strSQL)

                        Dim DataSet_Reducao_Z_Icms As New DataSet()
                        Adapter.FillSchema(DataSet_Reducao_Z_Icms, SchemaType.Source, "LCTOFISSAIREDUCAOZICMS")
                        Adapter.Fill(DataSet_Reducao_Z_Icms, "LCTOFISSAIREDUCAOZICMS")
                        Dim Table_Reducao_Z_Icms As DataTable = DataSet_Reducao_Z_Icms.Tables("LCTOFISSAIREDUCAOZICMS")

                        ' There is one destination row per company, header code and rate. The
                        ' first run inserts it, and later runs for the same launch update its base
                        ' and value.
                        If Table_Reducao_Z_Icms.Rows.Count <= 0 Then


                            strSQL = "INSERT INTO LCTOFISSAIREDUCAOZICMS " & _
                                     "( CODIGOEMPRESA," & _
                                     "  CODIGOREDUCAOZ," & _
                                     "  ALIQICMS," & _
                                     "  BASECALCULOICMS," & _
                                     "  VALORICMS)" &
                                     "VALUES " & _
                                     "                             (@CODIGOEMPRESA, @CODIGOREDUCAOZ, @ALIQICMS, @BASECALCULOICMS, @VALORICMS)"
                        Else
                            ' The WHERE repeats the lookup's three values, and the SET leaves the
                            ' rate itself untouched.
                            strSQL = "UPDATE LCTOFISSAIREDUCAOZICMS SET " & _
                                     "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                     "CODIGOREDUCAOZ = @CODIGOREDUCAOZ, " & _
                                     "BASECALCULOICMS = @BASECALCULOICMS, " & _
                                     "VALORICMS = @VALORICMS " & _
                                     "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " & _
                                     "ALIQICMS = @ALIQICMS AND " & _
                                     "CODIGOREDUCAOZ = @CODIGOREDUCAOZ"
                        End If

                        Dim cmdReducaoZTotalICMS As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(strSQL)

                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalICMS, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, Table_Reducao_Z_Icms)
                        ' CODIGOREDUCAOZ here is the code just looked up by origin key for this
                        ' row.
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalICMS, "@CODIGOREDUCAOZ", Cd_Chave_Reducao_Z_CHAVE, Table_Reducao_Z_Icms)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalICMS, "@ALIQICMS", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisICMS.Fields("NR_ALIQUOTA").Value), ("0.00")), ",", "."), Table_Reducao_Z_Icms)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalICMS, "@BASECALCULOICMS", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisICMS.Fields("VL_BASE_ICMS").Value), ("0.00")), ",", "."), Table_Reducao_Z_Icms)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalICMS, "@VALORICMS", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisICMS.Fields("VL_ICMS").Value), ("0.00")), ",", "."), Table_Reducao_Z_Icms)

                        '2 - EXECUTADO
                        ConexaoBancoDadosFireBird.ExecutarComando(cmdReducaoZTotalICMS)

                    End If

                    ' MoveNext sits outside the mode branch, so every row advances the loop in
                    ' both modes. Without it the loop would keep reprocessing the same row.
                    AdoRs_Reducao_Z_TotaisICMS.MoveNext()

                Loop

            End If

            ' Closing and releasing the recordset happens only when the loop finishes. A failure
            ' mid-loop leaves it open for the Catch to close.
            AdoRs_Reducao_Z_TotaisICMS.Close()
            Item_Lcto_Totais_ICMS = 0

            AdoRs_Reducao_Z_TotaisICMS = Nothing


            '****************************************************************************
            st_Status.Text = "Aguarde... Gerando dados da Redução Z Totais ISSQN."
            Application.DoEvents()


            AdoRs_Reducao_Z_TotaisISSQN = New ADODB.Recordset
            AdoRs_Reducao_Z_TotaisISSQN.ActiveConnection = CnBanco
            AdoRs_Reducao_Z_TotaisISSQN.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' The same filter applies to the ISSQN base: only rates with a base above zero are
            ' exported.
            strSQL = "SELECT * " & _
                     "FROM DBO.SEL_EXPORTAR_MIVORIO_REDUCAO_Z_TOTAIS_ISSQN " & _
                     "WHERE CD_LANCAMENTO = " & Cd_Lancamento & _
                     " AND VL_BASE_CALCULO > 0"

            AdoRs_Reducao_Z_TotaisISSQN.Open(strSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            strSQL = String.Empty

            If AdoRs_Reducao_Z_TotaisISSQN.RecordCount > 0 Then

                AdoRs_Reducao_Z_TotaisISSQN.MoveFirst()
                Do Until AdoRs_Reducao_Z_TotaisISSQN.EOF

                    ' This counter is separate from the ICMS one, so ISSQN elements number their
                    ' ITEM attribute from 1 again.
                    Item_Lcto_Totais_ISSQN = Item_Lcto_Totais_ISSQN + 1

                    If X_Integracao_WebService Then

                        ' The wrapper and child pair mirror the ICMS elements, with one
                        ' REDUCAOZTOTAISISSQN per rate under the root.
                        ObjXML.WriteStartElement("REDUCAOZTOTAISISSQN")
                        ObjXML.WriteAttributeString("ITEM", CStr(Item_Lcto_Totais_ISSQN))
                        ObjXML.WriteStartElement("TOTAISISSQN")
                        ObjXML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        ObjXML.WriteElementString("CHAVEORIGEM", X_Chave_Origem)
                        ObjXML.WriteElementString("ALIQISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisISSQN.Fields("NR_ALIQUOTA").Value), ("0.00")), ",", "."))
                        ObjXML.WriteElementString("BASECALCULOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisISSQN.Fields("VL_BASE_CALCULO").Value), ("0.00")), ",", "."))
                        ObjXML.WriteElementString("VALORISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisISSQN.Fields("VL_ISSQN").Value), ("0.00")), ",", "."))
                        ObjXML.WriteEndElement()

                        ObjXML.WriteEndElement()

                    Else

                        'Verificando a chave do lancamento
                        Cd_Chave_Reducao_Z_CHAVE = Get_Chave_Lcto_Fis_Sai_Red_Z_Firebird(X_Chave_Origem, _
                                                                                          Codigo_Empresa_Mivorio_Tributario)

                        ' This is the same per-row lookup as in the ICMS stage, against
                        ' LCTOFISSAIREDUCAOZISSQN and keyed by company, header code and ISSQN rate
                        ' to two decimals. It likewise needs the header row stored under
                        ' X_Chave_Origem.
                        strSQL = "SELECT * " & _
                                 "FROM LCTOFISSAIREDUCAOZISSQN " & _
                                 "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " & _
                                 "CODIGOREDUCAOZ = " & Cd_Chave_Reducao_Z_CHAVE & " AND " & _
                                 "ALIQISSQN = " & Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisISSQN.Fields("NR_ALIQUOTA").Value), ("0.00")), ",", ".")

                        Dim Adapter As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(strSQL)

                        Dim DataSet_Reducao_Z_ISSQN As New DataSet()
                        Adapter.FillSchema(DataSet_Reducao_Z_ISSQN, SchemaType.Source, "LCTOFISSAIREDUCAOZISSQN")
                        Adapter.Fill(DataSet_Reducao_Z_ISSQN, "LCTOFISSAIREDUCAOZISSQN")
                        Dim Table_Reducao_Z_ISSQN As DataTable = DataSet_Reducao_Z_ISSQN.Tables("LCTOFISSAIREDUCAOZISSQN")

                        ' A missing company, header code and rate combination is inserted. An
                        ' existing one only has its base and value rewritten.
                        If Table_Reducao_Z_ISSQN.Rows.Count <= 0 Then

                            strSQL = "INSERT INTO LCTOFISSAIREDUCAOZISSQN " & _
                                     "( CODIGOEMPRESA," & _
                                     "  CODIGOREDUCAOZ," & _
                                     "  ALIQISSQN," & _
                                     "  BASECALCULOISSQN," & _
                                     "  VALORISSQN)" &
                                     "VALUES " & _
                                     "                              (@CODIGOEMPRESA, @CODIGOREDUCAOZ, @ALIQISSQN, @BASECALCULOISSQN, @VALORISSQN)"
                        Else

                            ' The SET leaves the rate unchanged, and the WHERE repeats the three
                            ' values the lookup used.
                            strSQL = "UPDATE LCTOFISSAIREDUCAOZISSQN SET " & _
                                     "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                     "CODIGOREDUCAOZ = @CODIGOREDUCAOZ, " & _
                                     "BASECALCULOISSQN = @BASECALCULOISSQN, " & _
                                     "VALORISSQN = @VALORISSQN " & _
                                     "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " & _
                                     "ALIQISSQN = @ALIQISSQN AND " & _
                                     " CODIGOREDUCAOZ = @CODIGOREDUCAOZ"
                        End If

                        Dim cmdReducaoZTotalISSQN As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(strSQL)

                        ' The header code parameter is the one just fetched by origin key for this
                        ' row.
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalISSQN, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, Table_Reducao_Z_ISSQN)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalISSQN, "@CODIGOREDUCAOZ", Cd_Chave_Reducao_Z_CHAVE, Table_Reducao_Z_ISSQN)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalISSQN, "@ALIQISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisISSQN.Fields("NR_ALIQUOTA").Value), ("0.00")), ",", "."), Table_Reducao_Z_ISSQN)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalISSQN, "@BASECALCULOISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisISSQN.Fields("VL_BASE_CALCULO").Value), ("0.00")), ",", "."), Table_Reducao_Z_ISSQN)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdReducaoZTotalISSQN, "@VALORISSQN", Replace(Format(CDbl(AdoRs_Reducao_Z_TotaisISSQN.Fields("VL_ISSQN").Value), ("0.00")), ",", "."), Table_Reducao_Z_ISSQN)

                        '2 - EXECUTADO
                        ConexaoBancoDadosFireBird.ExecutarComando(cmdReducaoZTotalISSQN)

                    End If


                    ' MoveNext runs for every row regardless of mode, which is what lets the loop
                    ' reach EOF.
                    AdoRs_Reducao_Z_TotaisISSQN.MoveNext()

                Loop

            End If

            ' Released only on success, as in the ICMS stage, so the Catch closes it if the loop
            ' fails partway.
            AdoRs_Reducao_Z_TotaisISSQN.Close()
            Item_Lcto_Totais_ISSQN = 0

            AdoRs_Reducao_Z_TotaisISSQN = Nothing

            ' Closing the root and then the writer flushes redz.xml to disk. This must happen
            ' before the web service branch reopens the file. In database mode the file is left
            ' holding only the root element and its attributes.
            ObjXML.WriteEndElement()
            ObjXML.Close()


            If X_Integracao_WebService Then

                Dim SR As System.IO.StreamReader
                Dim TextoXML As String = ""
                Dim xNode As System.Xml.XmlNode

                ' The finished file is read back whole and parsed, so the service receives exactly
                ' what was written above. LoadXml throws on malformed content, which sends control
                ' to the Catch.
                SR = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\redz.xml")
                TextoXML = SR.ReadToEnd()
                SR.Close()
                Dim xDoc As New System.Xml.XmlDocument()
                xDoc.LoadXml(TextoXML)

                ' DocumentElement is the MIVORIOEMPRESARIAL root with every stage's elements
                ' inside it, passed to the service as one XmlNode.
                xNode = xDoc.DocumentElement

                ' The token CodTkWs travels in the SOAP header and the endpoint comes from
                ' Ds_Endereco_WebService, so both must be set before this method runs in web
                ' service mode.
                Dim ValidationHeader As New nMivorioTributario.ValidationSoapHeader
                ValidationHeader.DevToken = CodTkWs

                Dim DadosWS As New nMivorioTributario.Integracao_Mivorio_Tributario
                DadosWS.ValidationSoapHeaderValue = ValidationHeader
                DadosWS.Url = Ds_Endereco_WebService

                st_Status.Text = "Aguarde... Web Service."
                Application.DoEvents()
                ' The returned string decides the outcome. Any reply whose first two characters
                ' are not OK is treated as a rejection.
                Ds_Erro = DadosWS.Lancamentos_Reducao_Z(xNode)

                ' On success the key is read from characters 20 to 39 of the reply. For a reply
                ' where OK is followed by 17 further characters and then 4567, Mid(Ds_Erro, 20,
                ' 20) returns "4567". CLng then needs that slice to be numeric, or it throws into
                ' the Catch.
                If Mid(Ds_Erro, 1, 2) = "OK" Then

                    ' With X_Exportacao_Unica false, success is shown only through the status
                    ' text, with no dialog.
                    If X_Exportacao_Unica Then
                        Call MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Saídas:" & _
                                    Mid(Ds_Erro, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                    End If

                    st_Status.Text = "Aguarde... Gravando Chave"
                    ' Stores the returned key and status 2 on the source row for this launch. The
                    ' write happens only after an OK reply, so a rejected launch keeps its
                    ' previous status.
                    CnBanco.Execute("UPDATE DBO.TBL_PDV_REDUCAO_Z SET " & _
                                        "CD_CHAVE_MIVORIO_TRIBUTARIO = " & CLng(Mid(Ds_Erro, 20, 20)) & ", " & _
                                        "CD_STATUS_INTEGRACAO_MIVORIO = 2 " & _
                                                "WHERE CD_LANCAMENTO = " & Cd_Lancamento)
                Else

                    ' A rejection is reported through Trata_Erros with the full reply. No source
                    ' row is updated, and the method still ends with the status text set to
                    ' Pronto.
                    Call Trata_Erros("Falha no WebService de Lançamentos Fiscais Redução Z!" & vbCrLf & _
                                     Ds_Erro, "frm_Integracao_WS_Mivorio_Tributario")

                End If


            End If 'Fim da integração web service

            ' Reached only when no exception occurred, which includes the case where the web
            ' service rejected the data.
            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' The writer may already be closed or only partly written. Any error while closing it
            ' is swallowed so the recordset cleanup and the reporting below still run.
            Try
                ObjXML.Close()
                ObjXML = Nothing
            Catch f As Exception
            End Try

            ' State 1 is ADO's open state. Recordsets that finished stages already closed and set
            ' to Nothing fail the IsNot Nothing test and are skipped.
            If AdoRs_Impressora IsNot Nothing AndAlso AdoRs_Impressora.State = 1 Then AdoRs_Impressora.Close()
            If AdoRs_Reducao_Z IsNot Nothing AndAlso AdoRs_Reducao_Z.State = 1 Then AdoRs_Reducao_Z.Close()
            If AdoRs_Reducao_Z_TotaisICMS IsNot Nothing AndAlso AdoRs_Reducao_Z_TotaisICMS.State = 1 Then AdoRs_Reducao_Z_TotaisICMS.Close()
            If AdoRs_Reducao_Z_TotaisISSQN IsNot Nothing AndAlso AdoRs_Reducao_Z_TotaisISSQN.State = 1 Then AdoRs_Reducao_Z_TotaisISSQN.Close()

            If X_Integracao_WebService = False Then 'Não é web service então ele gera o log aqui, caso contrário, 
                'ele trata o erro mais abaixo

                t_fimArquivo = Now
                ' The elapsed time runs from the start stamp taken before the Try to the moment
                ' the failure was caught.
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)

                ' Both figures express the whole span, not a minutes-and-seconds split. A failure
                ' after 90 seconds is logged as 1.500000 minutos e 90.000000 segundos.
                Dim strTempoDecorrido As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & _
                                                    t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

                ' The log entry carries the exception text, this method's name and the start, end
                ' and elapsed times. It goes to Ds_Nome_Arquivo_Log, with the integration form's
                ' TreeView passed along.
                Call Gravar_Log_Exportacao(False, _
                                           Ds_Nome_Arquivo_Log, _
                                           frm_Integracao_Mivorio_Tributario.TreeView, _
                                           ex.Message, _
                                           System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                           "Inicio: " & t_inicioArquivo.ToString & _
                                                "  Fim: " & t_fimArquivo.ToString & _
                                                " Tempo Decorido: " & strTempoDecorrido, _
                                           False)
            Else 'Se for web service,trata os erros para fazer o registro na tabela log integração web service
                ' In web service mode the error goes to Trata_Erros instead, with the method name
                ' and Ds_Erro appended. Ds_Erro is empty when the failure happened before the
                ' service answered.
                Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & "Retorno WebService: " & Ds_Erro, "frm_Integracao_WS_Mivorio_Tributario")
            End If
        End Try
    End Sub

#End Region

#End Region

End Class
