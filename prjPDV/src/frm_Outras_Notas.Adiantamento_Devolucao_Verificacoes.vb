' Holds the part of the "other invoices" form that generates return-related current-account
' transfers and runs the checks made before an invoice is billed. Gera_Adiantamento_Devolucao
' resolves a history code and the entity's advance account, writes one row to the transfers table
' through an ADO recordset, and can post it to accounting and record a customer advance.
' Busca_Conta_Contabil returns the entity's accounting account by one of two lookup strategies,
' chosen by company configuration. The X_ validation functions read form controls and the
' database, show their own message boxes, and return True when the caller should stop.
' Carrega_Configuracao_Tipo_Documento fills form-level flags that X_Documento_Sem_Valor reads, so
' it must run first. Every database step goes through the shared CnBanco connection and updates
' the main form's status bar, calling DoEvents so the text repaints during the blocking call.
Imports ADODB
Imports nMivorio.Configuracoes
Imports nMivorio.TabOrder
Imports jalneMex
Imports nMivorio.Tools
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Design
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "Atributos"

#End Region

#Region "Constantes"

#End Region

#Region "Procedimentos e Funções"

    ''' <summary>
    ''' Writes a transfer between two current accounts for the current note. When X_Adiantamento is
    ''' True it also resolves the advance history and the entity's advance account and inserts a
    ''' customer advance row. Invalid amount or exit account ends the call silently. A missing
    ''' advance account ends it with a message. Any exception goes to Trata_Erros rather than to the
    ''' caller.
    ''' </summary>
    Private Sub Gera_Adiantamento_Devolucao(Cod_Lancamento As String, Valor_Adiantamento As String,
                                            Cod_Historico As String, Cod_Conta_Corrente_Saida As String,
                                            Cod_Conta_Corrente_Entrada As String, X_Adiantamento As Boolean)
        ' Declared outside the Try so the Finally block can cancel a pending AddNew and close the
        ' recordset even when an earlier step throws.
        Dim Rst As Recordset = Nothing
        Try
            ' Both values are later used directly, through CDbl and string concatenation into SQL,
            ' so non-numeric input is rejected here with no message.
            If Not IsNumeric(Valor_Adiantamento) Then
                Exit Sub
            End If
            If Not IsNumeric(Cod_Conta_Corrente_Saida) Then

                Exit Sub
            End If

            ' Stays empty when X_Adiantamento is False, so then it only matters if
            ' Cod_Conta_Corrente_Entrada is also blank.
            Dim Cod_Conta_Corrente_Entrada_Cliente As String = ""
            Dim SQL As String
            If X_Adiantamento Then
                Dim Dataset = New DataSet
                ' A numeric CD_HISTORICO_ADIANTAMENTO_CLIENTE in the first branch-configuration
                ' row replaces the history code passed in. Otherwise the argument is kept.
                Dataset = Get_Configuracoes_Filial()
                If Dataset.Tables.Count > 0 Then
                    If Dataset.Tables(0).Rows.Count > 0 Then
                        If IsNumeric(Dataset.Tables(0).Rows(0)("CD_HISTORICO_ADIANTAMENTO_CLIENTE").ToString) Then
                            Cod_Historico = Dataset.Tables(0).Rows(0)("CD_HISTORICO_ADIANTAMENTO_CLIENTE").ToString
                        End If
                    End If
                End If
                ' Warns but does not stop: it falls back to the first CD_HISTORICO greater than
                ' zero that Busca_Campo_Tabela returns.
                If Not IsNumeric(Cod_Historico) Then
                    MsgBox("Histórico de Adiantamentos não Configurado!" & Chr(13) & Chr(10) &
                           "Verifique o Cadastro de Filiais." & Chr(13) & Chr(10) &
                           "[Menu / Gerenciador Empresa / Cadastro de Filiais].",
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    frm_Principal.st_Status.Text = "Aguarde ... Buscando Código do Histórico."
                    Application.DoEvents()
                    Cod_Historico = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name,
                                                       Me.Name,
                                                       "CD_HISTORICO",
                                                       "TBL_CONTABIL_HISTORICO",
                                                       "CD_HISTORICO > 0", "", "", False)
                End If
                frm_Principal.st_Status.Text = "Aguarde ... Buscando Conta Corrente Adiantamento Entidade."
                Application.DoEvents()
                ' The entity's advance account is the current account flagged
                ' X_CONTA_ADIANTAMENTO_CLIENTE = 1. It becomes the saída account of the advance
                ' row inserted later.
                Cod_Conta_Corrente_Entrada_Cliente = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name,
                                                                        Me.Name,
                                                                        "CD_CONTA_CORRENTE",
                                                                        "TBL_FINANCEIRO_CONTA_CORRENTE",
                                                                        "(CD_ENTIDADE = " & Codigo_Numerico(txt_Entidade.Text) & ") AND " &
                                                                        "(X_CONTA_ADIANTAMENTO_CLIENTE = 1)", "", "", False)
                If Not IsNumeric(Cod_Conta_Corrente_Entrada_Cliente) Then
                    MsgBox("Conta Corrente de Adiantamento não Cadastrada para Entidade Atual!" & Chr(13) & Chr(10) &
                           "Lançamento de Adiantamento em Transferência entre Contas Correntes não pode ser Gerado.",
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If
            End If
            ' A blank entry account is filled with the entity's advance account. On the
            ' non-advance path this leaves it as the empty string.
            If Trim(Cod_Conta_Corrente_Entrada) = "" Then
                Cod_Conta_Corrente_Entrada = Cod_Conta_Corrente_Entrada_Cliente
            End If
            frm_Principal.st_Status.Text = "Aguarde ... Gerando Transferência Devolução."
            Application.DoEvents()
            Rst = New Recordset
            SQL = ""
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If .State = 1 Then .Close()
                ' CD_TRANSFERENCIA = 0 selects no rows. The recordset is opened only to get the
                ' table's columns for AddNew, with a pessimistic lock so Update writes straight
                ' through.
                SQL = "SELECT *  FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS WHERE (CD_TRANSFERENCIA = 0)"
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
            End With
            SQL = String.Empty
            frm_Principal.st_Status.Text = "Aguarde ... Gravando Transferência Devolução."
            Application.DoEvents()
            With Rst
                .AddNew()
                .Fields("CD_USUARIO").Value = Codigo_Usuario
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_ENTIDADE").Value = txt_Entidade.Text
                .Fields("CD_FILIAL").Value = ed_Filial.Text
                ' The arguments go to the opposite columns: Cod_Conta_Corrente_Entrada is stored
                ' as CD_CONTA_CORRENTE_SAIDA and Cod_Conta_Corrente_Saida as
                ' CD_CONTA_CORRENTE_ENTRADA. The stored transfer therefore runs from the entry
                ' account to the exit account.
                .Fields("CD_CONTA_CORRENTE_SAIDA").Value = Cod_Conta_Corrente_Entrada
                .Fields("CD_CONTA_CORRENTE_ENTRADA").Value = Cod_Conta_Corrente_Saida
                .Fields("CD_HISTORICO").Value = Cod_Historico
                .Fields("CD_NOTA").Value = lbl_Cod.Text
                ' Origin 15 marks the row as coming from a return. The operation code is 3 for
                ' advances and 1 otherwise, per the inline notes.
                .Fields("CD_ORIGEM_DADOS").Value = 15 ' - DEVOLUÇÃO.
                If X_Adiantamento Then
                    .Fields("CD_OPERACAO").Value = 3 ' - ADIANTAMENTO (Tabela de Configurações)
                Else
                    .Fields("CD_OPERACAO").Value = 1 ' - DEFAULT
                End If
                .Fields("DT_TRANSFERENCIA").Value = txt_DtEmissao.Text
                .Fields("NR_DOCUMENTO").Value = ed_Documento.Text
                If X_Adiantamento Then
                    .Fields("DS_REFERENTE").Value = "Adiantamento Referente NF Devolução Nr. " &
                                                     ed_Documento.Text & " - Lancamento: " & lbl_Cod.Text
                    .Fields("DS_OBS").Value = "Adiantamento Referente NF Devolução Nr. " &
                                              ed_Documento.Text & " - Lancamento: " & lbl_Cod.Text
                Else
                    .Fields("DS_REFERENTE").Value = "Devolução de Caixa Lancamento: " & Cod_Lancamento
                    .Fields("DS_OBS").Value = "Devolução de Caixa Lancamento: " & Cod_Lancamento
                End If
                ' Valor_Adiantamento was checked with IsNumeric above, so CDbl here converts using
                ' the current culture's decimal separator.
                .Fields("VL_TRANSFERENCIA").Value = CDbl(Valor_Adiantamento)
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                .Update()
                ' X_Contabilizar is form-level state set elsewhere. The procedure receives the
                ' CD_TRANSFERENCIA just saved, read back from the recordset after Update.
                If X_Contabilizar Then
                    frm_Principal.st_Status.Text = "Aguarde ... Gerando Contabilização Transferência Devolução."
                    Application.DoEvents()
                    CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & .Fields("CD_TRANSFERENCIA").Value() & ", 4, " &
                                    Codigo_Numerico(ed_Filial.Text) & ", 1, 1")
                End If
                If X_Adiantamento Then
                    frm_Principal.st_Status.Text = "Aguarde ... Gerando Adiantamento ao Cliente Informado."
                    Application.DoEvents()
                    ' The amount is turned into a culture-formatted string and any comma is
                    ' replaced with a dot for the SQL literal. Example: with a comma-decimal
                    ' culture, "150,75" becomes 150.75, prints as "150,75" and is sent as 150.75.
                    ' The date is formatted yyyy/MM/dd to match CONVERT style 102. Quotes in free
                    ' text are doubled. The branch is taken from Codigo_Filial, not from
                    ' ed_Filial.
                    CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_ADIANTAMENTOS(" &
                                    "    CD_ENTIDADE,                  " &
                                    "CD_CONTA_CORRENTE_ENTRADA,        " &
                                    "CD_CONTA_CORRENTE_SAIDA,             " &
                                    "CD_EMPRESA,             " &
                                    "CD_FILIAL,             " &
                                    "VL_ENTRADA,                                      " &
                                    "DT_LANCAMENTO,                                                                               " &
                                    "CD_LCTO_TRANSFERENCIA,                      " &
                                    "DS_REFERENTE,                                                                                                " &
                                    "X_ADTO_CLIENTE)" &
                                    "VALUES                                     " &
                                    "(" &
                                    Codigo_Numerico(txt_Entidade.Text) & ", " &
                                    Cod_Conta_Corrente_Saida & ", " &
                                    Cod_Conta_Corrente_Entrada_Cliente & ", " &
                                    Codigo_Empresa & ", " &
                                    Codigo_Filial & ", " &
                                    Replace(CDbl(Valor_Adiantamento), ",", ".") & ", " &
                                    "CONVERT(DATETIME, '" & Format(CDate(txt_DtLancamento.Text), "yyyy/MM/dd") &
                                                                      "',102), " &
                                    .Fields("CD_TRANSFERENCIA").Value & ", '" & "Adiantamento Referente NF Devolução Nr. " &
                                    Replace(ed_Documento.Text, "'", "''") &
                                    " - Lancamento: " & Replace(lbl_Cod.Text, "'", "''") & "', 1)")
                    ' Shown only on the advance path, after both the transfer row and the advance
                    ' row have been written, with the transfer's generated code.
                    MsgBox("Foi Gerando um Lançamento de Adiantamento em Transferência entre Contas Correntes," &
                            Chr(13) & Chr(10) &
                            "referente a Nota Fiscal de Devolução Atual.!" & Chr(13) & Chr(10) &
                            "Código Transferência: " & .Fields("CD_TRANSFERENCIA").Value,
                            MsgBoxStyle.OkOnly + MsgBoxStyle.Information, My.Application.Info.Title)
                End If
            End With
        Catch EX As Exception
            Trata_Erros(Ex.Message + Chr(13) + Chr(10) + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            ' If Update failed, the recordset is still in AddNew mode. CancelUpdate discards that
            ' pending row before Close.
            If Rst IsNot Nothing AndAlso Rst.State = 1 Then
                If Rst.EditMode <> EditModeEnum.adEditNone Then Rst.CancelUpdate()
                Rst.Close()
            End If
            Rst = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the entity's accounting account code as text. It returns an empty string when
    ''' nothing is found, and whatever was found before any exception occurred.
    ''' </summary>
    Private Function Busca_Conta_Contabil() As String

        Dim Resultado As String
        Dim Cod_Conta As String
        Dim Cnpj_Cpf = ""

        ' _______________________________________________________________________________ '
        '
        ' Inicialização
        '
        ' _______________________________________________________________________________ '

        Cod_Conta = ""

        ' _______________________________________________________________________________ '

        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando CNPJ/CPF do Cliente."
            Application.DoEvents()

            ' The entity's CPF/CNPJ is needed only by the automatic-account branch, but it is read
            ' on both paths.
            Cnpj_Cpf = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_CPFCNPJ", "TBL_ENTIDADES", "CD_ENTIDADE = " & Codigo_Numerico(txt_Entidade.Text), "", "", False)

            Dim Rst As New Recordset
            Dim SQL As String
            SQL = ""
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' With automatic account generation, the account is looked up in the chart of
                ' accounts by CPF/CNPJ. Otherwise it comes from the CD_CONTA_CTB_CLI column of the
                ' entity-account view.
                If Verifica_Empresa_Gera_Conta_Ctb_Automatica() Then
                    Dim x_usa_conta As Boolean
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração Empresa."
                    Application.DoEvents()
                    x_usa_conta = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_USA_CONTA_CTB_MATRIZ_FILIAL", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Conta Contábil do Cliente."
                    Application.DoEvents()
                    With Rst
                        If .State = 1 Then .Close()
                        ' X_USA_CONTA_CTB_MATRIZ_FILIAL switches between a partial match and an
                        ' exact match on the stored document number.
                        If x_usa_conta Then
                            ' Matches any X_ATRIBUTO = 1 account whose number contains the first
                            ' 10 characters anywhere. For example, "12345678000199" searches
                            ' '%1234567800%', so several accounts can match, and only the first
                            ' row returned is used.
                            SQL = "SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS " &
                                  "WHERE (NR_CPFCNPJ Like '%" & Replace(Mid(Cnpj_Cpf, 1, 10), "'", "''") & "%') AND " &
                                  "(X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                        Else
                            ' Exact match on the full document string, with single quotes doubled.
                            SQL = "SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS " &
                                  "WHERE (NR_CPFCNPJ = '" & Replace(Cnpj_Cpf, "'", "''") & "') AND " &
                                  "(X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                        End If
                        Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, SQL)
                        SQL = String.Empty
                        ' Only the first row's CD_CONTA is taken. With no rows, Cod_Conta keeps
                        ' its empty initial value.
                        If .RecordCount > 0 Then
                            Cod_Conta = .Fields("CD_CONTA").Value
                        End If
                        .Close()
                        Rst = Nothing
                    End With
                Else
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Conta Contábil Vinculado do Cliente."
                    Application.DoEvents()
                    With Rst
                        If .State = 1 Then .Close()
                        SQL = "SELECT * FROM DBO.SEL_ENTIDADES_CONTA_CONTABEIS " &
                              "WHERE (CD_ENTIDADE = " & Codigo_Numerico(txt_Entidade.Text) & ")"
                        Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, SQL)
                        SQL = String.Empty
                        If .RecordCount > 0 Then
                            ' A non-numeric or null CD_CONTA_CTB_CLI is ignored, so an entity
                            ' without a linked account yields an empty string.
                            If IsNumeric(.Fields("CD_CONTA_CTB_CLI").Value) Then
                                Cod_Conta = .Fields("CD_CONTA_CTB_CLI").Value
                            End If
                        End If
                        .Close()
                        Rst = Nothing
                    End With
                End If
            End With

            Resultado = Cod_Conta
        Catch EX As Exception
            Trata_Erros(Ex.Message + Chr(13) + Chr(10) + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
            Resultado = Cod_Conta
        End Try

        Return Resultado

    End Function

#End Region

#Region "Validações"

    ''' <summary>
    ''' A note counts as incomplete until it has been saved and lbl_Cod shows a numeric code.
    ''' </summary>
    Private Function X_Lancamento_Incompleto() As Boolean
        Return IIf(Not IsNumeric(lbl_Cod.Text), True, False)
    End Function

    ''' <summary>
    ''' Returns True, after a warning, when the note's status equals DOCUMENTO_IMPORTADO.
    ''' </summary>
    Private Function X_Documento_Importado() As Boolean
        ' CDbl throws on empty or non-numeric status text, and nothing here catches it, so the
        ' exception reaches the caller.
        If CDbl(ed_Status.Text) = DOCUMENTO_IMPORTADO Then
            MsgBox("ATENÇÃO! DOCUMENTO IMPORTADO - IMPOSSÍVEL CONTINUAR.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Handles the non-electronic case only: a billed non-NFe note triggers the message and
    ''' Relatorio(0), then returns True. A billed NF-e is left to X_Nota_Eletronica_Faturada.
    ''' </summary>
    Private Function X_Nota_Faturada(ByRef X_NFe As Boolean) As Boolean
        ' And is not short-circuiting, so Documento_Status() is evaluated even when X_NFe is True.
        If Documento_Status() = STATUS_FATURADO And Not X_NFe Then
            MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Relatorio(0)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True for a billed NF-e without any message, so the caller decides what to do with
    ''' it.
    ''' </summary>
    Private Function X_Nota_Eletronica_Faturada(ByRef X_NFe As Boolean) As Boolean
        Return Documento_Status() = STATUS_FATURADO And X_NFe
    End Function

    ''' <summary>
    ''' Blocks a complementary NF-e that has no referenced NF-e rows recorded for this note.
    ''' </summary>
    Private Function X_Finalidade_NFe_Referenciada(ByRef x_NFe As Boolean) As Boolean
        ' AndAlso skips the text comparison for non-NFe notes. For NF-e, the text is converted
        ' implicitly to compare with 2, and non-numeric text throws.
        If x_NFe AndAlso txt_Finalidade_NFe.Text = 2 Then
            If Busca_Count("TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA",
                           "CD_NOTA = " & Codigo_Numerico(lbl_Cod.Text)) <= 0 Then
                MsgBox("Para NF-e Complementar deve ser Referenciada uma NF-e",
                       MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Copies the selected document type's flags into form-level fields. If no type row matches,
    ''' the fields keep their previous values.
    ''' </summary>
    Private Function Carrega_Configuracao_Tipo_Documento() As Boolean
        Dim SQL As String = String.Empty
        Dim Rst As New Recordset
        With Rst
            .ActiveConnection = CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient
            SQL = "SELECT X_CREDITO_ICMS, " &
                  " X_CREDITO_IPI, " &
                  "X_SIMPLES_REMESSA, " &
                  "X_CUPOM_REFERENCIADO, " &
                  "CD_TIPO_DEVOLUCAO, " &
                  "X_GERA_FIN_CP, " &
                  "X_GERA_FIN_CR, " &
                  "X_GERA_DEBITO_ENTREGA " &
                  "FROM DBO.TBL_TIPO_DOCUMENTOS " &
                  "WHERE  CD_TIPODOCUMENTO = " & Codigo_Numerico(txt_TipoDoc.Text)
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, SQL)
            SQL = String.Empty
            ' Only the first matching row is read. CD_TIPODOCUMENTO is expected to identify a
            ' single type.
            If .RecordCount > 0 Then
                X_CreditoICMS = .Fields("X_CREDITO_ICMS").Value
                X_CreditoIPI = .Fields("X_CREDITO_IPI").Value
                X_Simples_Remessa = .Fields("X_SIMPLES_REMESSA").Value
                X_Cupom_Referenciado = .Fields("X_CUPOM_REFERENCIADO").Value
                Cod_Tipo_Devolucao = .Fields("CD_TIPO_DEVOLUCAO").Value
                X_GERA_FIN_CP = .Fields("X_GERA_FIN_CP").Value
                X_GERA_FIN_CR = .Fields("X_GERA_FIN_CR").Value
                X_GERA_DEBITO_ENTREGA = .Fields("X_GERA_DEBITO_ENTREGA").Value
            End If
            .Close()
        End With
        Rst = Nothing
    End Function

    ''' <summary>
    ''' Any exception, for example non-numeric text in the finalidade or total box, is reported and
    ''' treated as True, so a value that can't be parsed blocks billing.
    ''' </summary>
    Private Function X_Documento_Sem_Valor() As Boolean
        Try
            ' Depends on flags from Carrega_Configuracao_Tipo_Documento. Documents that credit
            ' ICMS or IPI, or are simple remittances, may have zero value. The check applies only
            ' when finalidade is 1.
            If txt_Finalidade_NFe.Text = 1 And Not X_CreditoICMS And Not X_Simples_Remessa And
               Not X_CreditoIPI Then
                ' The total text is converted implicitly for the comparison, so "0" and negative
                ' values both block.
                If ed_VlTotalNF.Text <= 0 Then
                    MsgBox("Documento sem Valor para Faturamento.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                           My.Application.Info.Title)
                    Return True
                End If
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message + Chr(13) + Chr(10) + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
            Return True
        End Try
        Return False
    End Function

    Private Function X_Nota_Sem_Item() As Boolean
        ' Compares text exactly with "0", so an empty box or a formatted zero such as "0,00" does
        ' not trigger the message.
        If ed_NrItens.Text = "0" Then
            MsgBox("Nenhum Item/Produto foi Informado!.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                   My.Application.Info.Title)
            Return True
        Else
            Return False
        End If
    End Function

    Private Function X_Quantidade_Volumes_Zerada() As Boolean

        Dim X_Existe_Volumes_Zerado As Boolean

        ' Zero or negative volume counts block billing. Empty text makes CDbl throw, and that
        ' exception is not caught here.
        If CDbl(txt_QtdeVolumes.Text) <= NUMERO_ZERO Then
            MsgBox("A Quantidade de Volumes Não Foi Informada! É Necessário" & Chr(13) & Chr(10) &
                   "Informar a Quantidade de Volumes no Documento para Faturamento.",
                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            X_Existe_Volumes_Zerado = True
        Else
            X_Existe_Volumes_Zerado = False
        End If

        Return X_Existe_Volumes_Zerado

    End Function

    ''' <summary>
    ''' Blocks the process when an access key is already recorded for this note, its branch and
    ''' company under series "NFO".
    ''' </summary>
    Private Function X_Documento_Faturado_Sefaz() As Boolean

        Dim X_Saida As Boolean
        Dim Chave_Acesso_Nota As String = String.Empty
        Dim Status_Nota As String = String.Empty

        ' Both variables start empty and are read back after the call. The block below is reached
        ' only when the call puts a non-blank key into Chave_Acesso_Nota.
        Call Retorna_Chave_Lancamento_Serie("NFO", Me.lbl_Cod.Text, Chave_Acesso_Nota, Status_Nota, Codigo_Empresa, Me.ed_Filial.Text)

        ' Trim treats a key made only of spaces as absent.
        If Trim(Chave_Acesso_Nota) <> "" Then
            MsgBox("A T E N Ç Ã O ! ! !" & vbCrLf & vbCrLf & "ESTE DOCUMENTO JÁ ESTÁ FATURADO COM A CHAVE DE ACESSO NÚMERO:" & vbCrLf & Chave_Acesso_Nota & vbCrLf & " COM STATUS NA SEFAZ: " & Status_Nota & vbCrLf & vbCrLf & _
                   "O PROCESSO NÃO PODERÁ CONTINUAR" & vbCrLf & vbCrLf & "INFORME O ADMINISTRADOR DO SISTEMA!", MsgBoxStyle.Critical, My.Application.Info.Title)
            X_Saida = True
        Else
            X_Saida = False
        End If

        Return X_Saida

    End Function

    ''' <summary>
    ''' Lists the materials on this note's items whose X_ATIVO is 0 and shows them in a warning.
    ''' </summary>
    Private Function X_Alerta_Produto_Inativo() As Boolean
        Dim SQL As String = String.Empty
        Dim Rst As New Recordset
        With Rst
            .ActiveConnection = CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient
            ' The inner join drops items whose material no longer exists. Only existing, inactive
            ' materials are reported.
            SQL = "SELECT ITENS.CD_ITEM AS CD_ITEM, MAT.CD_MATERIAL AS CD_MATERIAL, MAT.DS_MATERIAL AS DS_MATERIAL, MAT.X_ATIVO AS X_ATIVO " &
                     "FROM TBL_NOTAS_EMITIDAS_ITENS ITENS INNER JOIN TBL_MATERIAIS MAT " &
                     "ON ITENS.CD_MATERIAL = MAT.CD_MATERIAL " &
                     "WHERE ITENS.CD_NOTA =  " & Codigo_Numerico(lbl_Cod.Text) & "  AND MAT.X_ATIVO = 0"
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, SQL)
            SQL = String.Empty
            Dim msg As String = String.Empty
            ' Builds one line per inactive item, so a material used on two items is listed twice.
            If .RecordCount > 0 Then
                Do While Not .EOF
                    msg += "Item: " & .Fields("CD_ITEM").Value & " Material: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & " " & vbCrLf
                    .MoveNext()
                Loop
            End If
            ' Shows the box only when at least one line was built. Otherwise the check is silent.
            If Trim(msg) <> "" Then
                MsgBox("ATENÇÃO! EXISTEM PRODUTOS INATIVOS NA NOTA-FISCAL: " & vbCrLf & vbCrLf & msg, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If
            .Close()
        End With
        Rst = Nothing
    End Function

#End Region

End Class
