' Copies stock reference data between two ADO databases: the read routines pull material groups
' and genres from the connection CnBanco_Box into form-level lists, and the write routines upsert
' CFOP, CME and tax-situation entries from form-level lists into the connection CnBanco. Each
' write routine builds a per-item query with Montar_SQL_Gravar, opens it with a pessimistic lock,
' then adds a row or edits the one found, so one routine handles both insert and update. The read
' routines share the recordset TbPesquisa_Dados and the write routines share TbGravar_Dados, so
' these routines must run one after another. Errors are passed to Trata_Erros instead of being
' rethrown, so the caller carries on after a failure.
Imports System.Data.OleDb
Imports System.Reflection
Imports ADODB


Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

#Region "Declaração de Objetos"

#End Region

#Region "Localizar Dados do Estoque (Box)"

    ''' <summary>
    ''' Rebuilds Lista_Produtos_Grupos from every row of TBL_MATERIAIS_GRUPO; the list is replaced
    ''' on each call, and a failure partway leaves it holding only the rows read before the error.
    ''' </summary>
    Private Sub Get_Materiais_Grupo()
        Try

            ' One object is filled per row and then swapped for a new instance after it is added,
            ' so each list entry stays a separate object.
            Dim objMat_QE_Grupos As New Materiais_QE_Grupos

            Lista_Produtos_Grupos = New List(Of Materiais_QE_Grupos)

            TbPesquisa_Dados = New ADODB.Recordset

            st_Status.Text = "Aguarde... Carregando Unidades - PE."
            ' DoEvents lets the status label repaint before the blocking query runs.
            Application.DoEvents()

            Dim Comando As String = String.Empty

            With TbPesquisa_Dados
                ' A client-side cursor makes RecordCount give the real row count, which the later
                ' check depends on.
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient

                Comando = "SELECT * FROM DBO.TBL_MATERIAIS_GRUPO"

                .Open(Comando, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                Comando = String.Empty

                ' With zero rows the loop is skipped and the list stays empty but not Nothing.
                If .RecordCount > 0 Then

                    Do While .EOF = False

                        ' CStr on a NULL CD_GRUPO or DS_GRUPO throws, which ends the whole load
                        ' through the Catch block.
                        objMat_QE_Grupos.CD_GRUPO = CStr(.Fields("CD_GRUPO").Value)
                        objMat_QE_Grupos.DS_GRUPO = CStr(.Fields("DS_GRUPO").Value)

                        ' DS_OBS is optional; when it is NULL the fresh object keeps its default
                        ' value for that field.
                        If IsDBNull(.Fields("DS_OBS").Value) = False Then
                            objMat_QE_Grupos.DS_OBS = CStr(.Fields("DS_OBS").Value)
                        End If

                        Lista_Produtos_Grupos.Add(objMat_QE_Grupos)

                        objMat_QE_Grupos = New Materiais_QE_Grupos

                        .MoveNext()

                    Loop

                End If

                .Close()

            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            ' Closes the recordset only when it is still open, so a failure that happens before
            ' Open does not raise a second error inside the handler.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ADODB.ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Get_Materiais_Grupo, applied to TBL_MATERIAIS_GENERO; it replaces
    ''' Lista_Produtos_Generos on each call.
    ''' </summary>
    Private Sub Get_Materiais_Generos()
        Try

            Dim objMat_QE_Generos As New Materiais_QE_Generos

            Lista_Produtos_Generos = New List(Of Materiais_QE_Generos)

            TbPesquisa_Dados = New ADODB.Recordset

            st_Status.Text = "Aguarde... Carregando Generos - PE."
            Application.DoEvents()

            Dim Comando As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient

                Comando = "SELECT * FROM DBO.TBL_MATERIAIS_GENERO"

                .Open(Comando, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                Comando = String.Empty

                If .RecordCount > 0 Then

                    Do While .EOF = False

                        objMat_QE_Generos.CD_GENERO = CStr(.Fields("CD_GENERO").Value)
                        objMat_QE_Generos.DS_GENERO = CStr(.Fields("DS_GENERO").Value)

                        ' A NULL DS_OBS leaves the default value on the new object instead of
                        ' failing in CStr.
                        If IsDBNull(.Fields("DS_OBS").Value) = False Then
                            objMat_QE_Generos.DS_OBS = CStr(.Fields("DS_OBS").Value)
                        End If

                        Lista_Produtos_Generos.Add(objMat_QE_Generos)

                        ' A new instance for the next row keeps the object just added from being
                        ' overwritten.
                        objMat_QE_Generos = New Materiais_QE_Generos

                        .MoveNext()

                    Loop

                End If

                .Close()

            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ADODB.ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Gravar Dados do Estoque (Box)"

    ''' <summary>
    ''' Upserts each entry of Lista_CFOP into TBL_CFOP on CnBanco, keyed by CD_CFOP; every item is
    ''' written with its own Update, so items saved before an error stay saved.
    ''' </summary>
    Private Sub Gravar_CFOP()
        Try

            TbGravar_Dados = New ADODB.Recordset

            st_Status.Text = "Aguarde... Gravando CFOP."
            Application.DoEvents()

            Dim Comando As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each c As CFOP_QE In Me.Lista_CFOP

                    ' A State of 1 means the recordset is open; the previous item's recordset must
                    ' be closed before Open can run again on it.
                    If .State = 1 Then .Close()

                    ' The key is appended unquoted, so a CD_CFOP of 5102 gives the filter "CD_CFOP
                    ' = 5102"; the third argument is True here and False in the other write
                    ' routines.
                    Comando = Montar_SQL_Gravar("TBL_CFOP", "CD_CFOP = " & c.CD_CFOP, True)

                    .Open(Comando, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Comando = String.Empty

                    ' No matching row means a new CFOP, so a row is added and its key is set; an
                    ' existing row keeps its key and only its other fields change.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CFOP").Value = c.CD_CFOP
                    End If

                    ' The audit fields are written on both insert and update, with user code 0 and
                    ' the server date held in Dt_Servidor.
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Dt_Servidor

                    ' Blank or whitespace-only text fields are skipped, so an update never wipes
                    ' an existing value with an empty one.
                    If Trim(c.DS_CFOP_DENTRO) <> "" Then .Fields("DS_CFOP_DENTRO").Value = c.DS_CFOP_DENTRO
                    If Trim(c.DS_CFOP_DENTRO) <> "" Then .Fields("DS_CFOP_DENTRO").Value = c.DS_CFOP_DENTRO
                    If Trim(c.DS_NATUREZA_OPERACAO) <> "" Then .Fields("DS_NATUREZA_OPERACAO").Value = c.DS_NATUREZA_OPERACAO
                    If Trim(c.DS_NATUREZA_RESUMIDA) <> "" Then .Fields("DS_NATUREZA_RESUMIDA").Value = c.DS_NATUREZA_RESUMIDA
                    If Trim(c.DS_OBS) <> "" Then .Fields("DS_OBS").Value = c.DS_OBS

                    .Update()

                Next

                ' SQL Server allows IDENTITY_INSERT ON for only one table per session, so the
                ' setting for TBL_CFOP is turned off on this connection once the loop ends.
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_CFOP OFF")

                If .State = 1 Then .Close()

            End With

            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' Cancels any pending AddNew or edit before closing, so the half-written row is
            ' dropped and not sent.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            TbGravar_Dados = Nothing
            ' Turns IDENTITY_INSERT off on the error path as well; the inner Try keeps a failure
            ' there from hiding the original error.
            Try
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_CFOP OFF")
            Catch
            End Try
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Upserts each entry of Lista_Natureza into TBL_CME, keyed by CD_CME and tied to the current
    ''' Codigo_Empresa.
    ''' </summary>
    Private Sub Gravar_Naturezas()
        Try

            TbGravar_Dados = New ADODB.Recordset

            st_Status.Text = "Aguarde... Gravando Tipo Item Materiais."
            Application.DoEvents()

            Dim Comando As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each c As Naturezas_QE In Me.Lista_Natureza

                    If .State = 1 Then .Close()

                    Comando = Montar_SQL_Gravar("TBL_CME", "CD_CME = " & c.CD_CME, False)

                    .Open(Comando, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Comando = String.Empty

                    ' DT_CADASTRO is set only on new rows, so existing records keep their original
                    ' registration date.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("DT_CADASTRO").Value = Dt_Servidor
                    End If

                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Dt_Servidor

                    ' The key and company code are written on every pass, for found rows as well
                    ' as new ones.
                    .Fields("CD_CME").Value = c.CD_CME
                    .Fields("CD_EMPRESA").Value = Codigo_Empresa

                    ' Text and code fields follow the skip-if-blank rule: an empty value in the
                    ' list leaves the stored column as it is.
                    If Trim(c.CD_TRANSACAO) <> "" Then .Fields("CD_TRANSACAO").Value = c.CD_TRANSACAO
                    If Trim(c.CD_CFOP_CONTRIBUINTE) <> "" Then .Fields("CD_CFOP_CONTRIBUINTE").Value = c.CD_CFOP_CONTRIBUINTE
                    If Trim(c.CD_CFOP_NAO_CONTRIBUINTE) <> "" Then .Fields("CD_CFOP_NAO_CONTRIBUINTE").Value = c.CD_CFOP_NAO_CONTRIBUINTE
                    If Trim(c.CD_CFOP_SERVICO) <> "" Then .Fields("CD_CFOP_SERVICO").Value = c.CD_CFOP_SERVICO
                    If Trim(c.CD_SITTRIBUTARIA_IPI_ENTRADA) <> "" Then .Fields("CD_SITTRIBUTARIA_IPI_ENTRADA").Value = c.CD_SITTRIBUTARIA_IPI_ENTRADA
                    If Trim(c.CD_SITTRIBUTARIA_IPI_SAIDA) <> "" Then .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = c.CD_SITTRIBUTARIA_IPI_SAIDA
                    If Trim(c.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA) <> "" Then .Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value = c.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA
                    If Trim(c.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA) <> "" Then .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value = c.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA
                    If Trim(c.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS) <> "" Then .Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value = c.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS
                    If Trim(c.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS) <> "" Then .Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value = c.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS
                    If Trim(c.DS_SITTRIBUTARIA) <> "" Then .Fields("DS_SITTRIBUTARIA").Value = c.DS_SITTRIBUTARIA
                    If Trim(c.DS_CME) <> "" Then .Fields("DS_CME").Value = c.DS_CME
                    If Trim(c.DS_EXTENSAO_CONTABIL_AVISTA) <> "" Then .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value = c.DS_EXTENSAO_CONTABIL_AVISTA
                    If Trim(c.NR_MOD_BC) <> "" Then .Fields("NR_MOD_BC").Value = c.NR_MOD_BC
                    If Trim(c.NR_MOD_BCST) <> "" Then .Fields("NR_MOD_BCST").Value = c.NR_MOD_BCST
                    If Trim(c.NR_TRIBUTACAO_ISSQN) <> "" Then .Fields("NR_TRIBUTACAO_ISSQN").Value = c.NR_TRIBUTACAO_ISSQN
                    If Trim(c.CD_SITTRIBUTARIA_ISS) <> "" Then .Fields("CD_SITTRIBUTARIA_ISS").Value = c.CD_SITTRIBUTARIA_ISS
                    If Trim(c.DS_REGRA_BASE_ICMS) <> "" Then .Fields("DS_REGRA_BASE_ICMS").Value = c.DS_REGRA_BASE_ICMS
                    If Trim(c.DS_REGRA_VALOR_ICMS) <> "" Then .Fields("DS_REGRA_VALOR_ICMS").Value = c.DS_REGRA_VALOR_ICMS
                    If Trim(c.DS_REGRA_BASE_IPI) <> "" Then .Fields("DS_REGRA_BASE_IPI").Value = c.DS_REGRA_BASE_IPI
                    If Trim(c.DS_REGRA_VALOR_IPI) <> "" Then .Fields("DS_REGRA_VALOR_IPI").Value = c.DS_REGRA_VALOR_IPI
                    If Trim(c.DS_REGRA_BASE_PIS) <> "" Then .Fields("DS_REGRA_BASE_PIS").Value = c.DS_REGRA_BASE_PIS
                    If Trim(c.DS_REGRA_VALOR_PIS) <> "" Then .Fields("DS_REGRA_VALOR_PIS").Value = c.DS_REGRA_VALOR_PIS
                    If Trim(c.DS_REGRA_BASE_COFINS) <> "" Then .Fields("DS_REGRA_BASE_COFINS").Value = c.DS_REGRA_BASE_COFINS
                    If Trim(c.DS_REGRA_VALOR_COFINS) <> "" Then .Fields("DS_REGRA_VALOR_COFINS").Value = c.DS_REGRA_VALOR_COFINS
                    If Trim(c.CD_TIPO_BASE_INSS) <> "" Then .Fields("CD_TIPO_BASE_INSS").Value = c.CD_TIPO_BASE_INSS
                    If Trim(c.DS_REGRA_OBS_ITEM) <> "" Then .Fields("DS_REGRA_OBS_ITEM").Value = c.DS_REGRA_OBS_ITEM
                    ' The X_ fields are written unconditionally, so the list's values always
                    ' overwrite whatever is stored in those columns.
                    .Fields("X_ESTOQUE").Value = c.X_ESTOQUE
                    .Fields("X_FATURAMENTO").Value = c.X_FATURAMENTO
                    .Fields("X_CUSTO_MEDIO").Value = c.X_CUSTO_MEDIO
                    .Fields("X_DESABILITA_CALCULO_IMPOSTOS").Value = c.X_DESABILITA_CALCULO_IMPOSTOS
                    .Fields("X_TOTAL_PRODUTO_NFE").Value = c.X_TOTAL_PRODUTO_NFE
                    .Fields("X_SITTRIBUTARIA").Value = c.X_SITTRIBUTARIA

                    ' Each item is committed on its own; an exception on one item stops the loop,
                    ' and items already written are not rolled back.
                    .Update()

                Next

                If .State = 1 Then .Close()

            End With

            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' Any pending edit is cancelled before closing, the same as in Gravar_CFOP.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Upserts each entry of Lista_SitTributaria into TBL_MATERIAIS_SITTRIBUTARIA, keyed by
    ''' CD_SITTRIBUTARIA.
    ''' </summary>
    Private Sub Gravar_SitTributaria()
        Try

            TbGravar_Dados = New ADODB.Recordset

            st_Status.Text = "Aguarde... Gravando Sit. Tributária."
            Application.DoEvents()

            Dim Comando As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each c As Materiais_SitTributaria_QE In Me.Lista_SitTributaria

                    If .State = 1 Then .Close()

                    Comando = Montar_SQL_Gravar("TBL_MATERIAIS_SITTRIBUTARIA", "CD_SITTRIBUTARIA = " & c.CD_SITTRIBUTARIA, False)

                    .Open(Comando, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Comando = String.Empty

                    ' Only AddNew depends on whether a row was found; the field writes below run
                    ' the same way for new and existing rows.
                    If .RecordCount <= 0 Then .AddNew()

                    ' The key is assigned even on an existing row, where it rewrites the same
                    ' value the filter matched.
                    .Fields("CD_SITTRIBUTARIA").Value = c.CD_SITTRIBUTARIA
                    If Trim(c.DS_SITTRIBUTARIA) <> "" Then .Fields("DS_SITTRIBUTARIA").Value = c.DS_SITTRIBUTARIA
                    ' X_SUBSTITUICAO is always written, while DS_SITTRIBUTARIA keeps its stored
                    ' value when the incoming text is blank.
                    .Fields("X_SUBSTITUICAO").Value = c.X_SUBSTITUICAO
                    .Update()

                Next

                If .State = 1 Then .Close()

            End With

            TbGravar_Dados = Nothing

        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
