' Reconciles an invoice launch's freight, discount and other charges with its originating quotes
' or orders, and stores a generated DANFE PDF in the database. It also answers three yes/no checks
' for sales screens: whether a payment method fits a carteira, whether a launch is overdue and
' whether a product is authorized for an entity. Database access uses ADODB recordsets with a
' client-side cursor on the shared CnBanco connection. Failures are reported through Trata_Erros
' instead of being thrown. Each check starts from the permissive answer and changes it only when
' the data proves a restriction, so an error during a check leaves the permissive answer.
Imports prj_PDV.Conexao
Imports prj_PDV.ModuloEmissao
Imports System.IO

Imports System.Drawing.Printing
Imports ADODB
Imports Pririro
Imports System.Security.Cryptography
Imports System
Imports System.Reflection
Imports System.Net.Mail
Imports MRG.Controls.UI

Imports BemaFiscal
Imports nMivorio_NFe
Imports System.Data.SqlClient

Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities
Imports System.Management
Imports System.Net.NetworkInformation
Imports Ninject

Partial Module Funcoes

    ''' <summary>
    ''' Compares the TBL_NOTAS_FATURAMENTO row with the totals of its source and, when they differ,
    ''' copies the source's freight, other charges and discount onto the invoice. Quote values come
    ''' from summing every linked quote when more than one is linked, else from the invoice's own
    ''' quote code. The order step uses the same rules but runs second and overwrites the quote
    ''' values whenever it finds rows, so orders take precedence when both exist.
    ''' </summary>
    Public Sub Validar_Totais_LancamentoVenda_Origem(ByVal Formulario As System.Windows.Forms.Form,
                                                     ByVal Cod_LancamentoVenda As String)
        frm_Principal.st_Status.Text = "Aguarde... Validando Documento de Acordo com Lançamento Originário."

        Try

            Dim Rst_Nf_Fat As New ADODB.Recordset
            With Rst_Nf_Fat
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_Total_Nf_Fat As New ADODB.Recordset
            With Rst_Total_Nf_Fat
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim sSQL As String = String.Empty

            ' Amounts are held as strings and converted with CDbl only when compared. The "0"
            ' defaults make a source that returned no row compare as zero.
            Dim Vl_TotalNF, Vl_TotalEnt, Cd_Pedido, Cd_Orcamento As String
            Dim Vl_Frete, Vl_FreteEnt, Vl_Desconto, Vl_DescontoEnt, Vl_Outras, Vl_OutrasEnt As String
            Dim Vl_OrcQtd, Vl_PedQtd As String

            Vl_TotalNF = "0" : Vl_TotalEnt = "0" : Cd_Pedido = String.Empty : Cd_Orcamento = String.Empty
            Vl_Frete = "0" : Vl_FreteEnt = "0" : Vl_Desconto = "0" : Vl_DescontoEnt = "0" : Vl_Outras = "0" : Vl_OutrasEnt = "0"

            ' These link-table counts choose between summing all linked quotes or orders and
            ' reading the single code stored on the invoice.
            Vl_PedQtd = Busca_Count("TBL_PEDIDOS_NF_FATURAMENTO", "CD_LANCAMENTO_FATURAMENTO = " & Cod_LancamentoVenda)
            Vl_OrcQtd = Busca_Count("TBL_ORCAMENTOS_NF_FATURAMENTO", "CD_LANCAMENTO_FATURAMENTO = " & Cod_LancamentoVenda)

            With Rst_Nf_Fat
                sSQL = "SELECT CD_LANCAMENTO, CD_PEDIDO, CD_ORCAMENTO,  VL_FRETE, VL_OUTRAS, VL_DESCONTO, VL_TOTAL " &
                       "FROM dbo.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Cod_LancamentoVenda
                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Formulario.Name, Rst_Nf_Fat, sSQL)
                sSQL = String.Empty
                If .RecordCount > 0 Then
                    If Not IsDBNull(.Fields("CD_ORCAMENTO").Value) Then Cd_Orcamento = .Fields("CD_ORCAMENTO").Value
                    If Not IsDBNull(.Fields("CD_PEDIDO").Value) Then Cd_Pedido = .Fields("CD_PEDIDO").Value

                    Vl_TotalNF = .Fields("VL_TOTAL").Value
                    Vl_Frete = .Fields("VL_FRETE").Value
                    Vl_Desconto = .Fields("VL_DESCONTO").Value
                    Vl_Outras = .Fields("VL_OUTRAS").Value

                    If Vl_OrcQtd > 1 Then
                        With Rst_Total_Nf_Fat
                            sSQL = " SELECT SUM(VL_FRETE) AS VL_FRETE, SUM(VL_DESCONTO) AS VL_DESCONTO, SUM(VL_TOTAL) AS VL_TOTAL, SUM(VL_OUTRAS) AS VL_OUTRAS " &
                                   " FROM DBO.TBL_ORCAMENTOS_NF_FATURAMENTO " &
                                   " INNER JOIN DBO.TBL_ORCAMENTOS " &
                                   " ON DBO.TBL_ORCAMENTOS.CD_ORCAMENTO = TBL_ORCAMENTOS_NF_FATURAMENTO.CD_ORCAMENTO " &
                                   " WHERE CD_LANCAMENTO_FATURAMENTO = " & Cod_LancamentoVenda
                            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Formulario.Name, Rst_Total_Nf_Fat, sSQL)
                            sSQL = String.Empty
                            If .RecordCount > 0 Then
                                Vl_TotalEnt = .Fields("VL_TOTAL").Value
                                Vl_FreteEnt = .Fields("VL_FRETE").Value
                                Vl_DescontoEnt = .Fields("VL_DESCONTO").Value
                                Vl_OutrasEnt = .Fields("VL_OUTRAS").Value
                            End If
                        End With

                    ElseIf IsNumeric(Cd_Orcamento) = True Then
                        With Rst_Total_Nf_Fat
                            sSQL = " SELECT  CD_ORCAMENTO, VL_FRETE, VL_DESCONTO, VL_TOTAL, VL_OUTRAS " &
                                   "FROM  dbo.TBL_ORCAMENTOS " &
                                   "WHERE CD_ORCAMENTO =  " & Cd_Orcamento
                            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Formulario.Name, Rst_Total_Nf_Fat, sSQL)
                            sSQL = String.Empty
                            If .RecordCount > 0 Then
                                Vl_TotalEnt = .Fields("VL_TOTAL").Value
                                Vl_FreteEnt = .Fields("VL_FRETE").Value
                                Vl_DescontoEnt = .Fields("VL_DESCONTO").Value
                                Vl_OutrasEnt = .Fields("VL_OUTRAS").Value
                            End If
                        End With
                    End If

                    If Vl_PedQtd > 1 Then
                        With Rst_Total_Nf_Fat
                            sSQL = " SELECT SUM(VL_FRETE) AS VL_FRETE, SUM(VL_DESCONTO) AS VL_DESCONTO, SUM(VL_TOTAL) AS VL_TOTAL, SUM(VL_OUTRAS) AS VL_OUTRAS " &
                                   " FROM DBO.TBL_PEDIDOS_NF_FATURAMENTO " &
                                   " INNER JOIN DBO.TBL_PEDIDOS " &
                                   " ON TBL_PEDIDOS_NF_FATURAMENTO.CD_PEDIDO = TBL_PEDIDOS.CD_PEDIDO" &
                                   " WHERE CD_LANCAMENTO_FATURAMENTO = " & Cod_LancamentoVenda
                            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Formulario.Name, Rst_Total_Nf_Fat, sSQL)
                            sSQL = String.Empty
                            If .RecordCount > 0 Then
                                Vl_TotalEnt = .Fields("VL_TOTAL").Value
                                Vl_FreteEnt = .Fields("VL_FRETE").Value
                                Vl_DescontoEnt = .Fields("VL_DESCONTO").Value
                                Vl_OutrasEnt = .Fields("VL_OUTRAS").Value
                            End If
                        End With
                    ElseIf IsNumeric(Cd_Pedido) = True Then
                        With Rst_Total_Nf_Fat
                            sSQL = " SELECT  CD_PEDIDO, VL_FRETE, VL_DESCONTO, VL_TOTAL, VL_OUTRAS " &
                                   "FROM  dbo.TBL_PEDIDOS " &
                                   "WHERE CD_PEDIDO =  " & Cd_Pedido
                            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Formulario.Name, Rst_Total_Nf_Fat, sSQL)
                            sSQL = String.Empty
                            If .RecordCount > 0 Then
                                Vl_TotalEnt = .Fields("VL_TOTAL").Value
                                Vl_FreteEnt = .Fields("VL_FRETE").Value
                                Vl_DescontoEnt = .Fields("VL_DESCONTO").Value
                                Vl_OutrasEnt = .Fields("VL_OUTRAS").Value
                            End If
                        End With
                    End If

                    Dim Str_Update As String = String.Empty
                    ' The update requires a quote or order code on the invoice row itself, so
                    ' totals found only through link tables never trigger it. A difference in any
                    ' of the four amounts triggers it, but VL_TOTAL is not written. For example,
                    ' invoice freight 10 against source freight 15 sets VL_FRETE to 15 and leaves
                    ' VL_TOTAL unchanged.
                    If (IsNumeric(Cd_Orcamento) = True Or IsNumeric(Cd_Pedido) = True) AndAlso
                       (CDbl(Vl_TotalNF) <> CDbl(Vl_TotalEnt) Or
                        CDbl(Vl_DescontoEnt) <> CDbl(Vl_Desconto) Or
                        CDbl(Vl_OutrasEnt) <> CDbl(Vl_Outras) Or
                        CDbl(Vl_FreteEnt) <> CDbl(Vl_Frete)) Then

                        ' CDbl followed by string concatenation uses the current culture, so a
                        ' decimal comma is replaced by the dot SQL expects: 12,5 becomes 12.5.
                        Str_Update = " UPDATE  DBO.TBL_NOTAS_FATURAMENTO " &
                                     " SET     VL_FRETE =   " & Replace(CDbl(Vl_FreteEnt), ",", ".") &
                                     "   ,VL_OUTRAS = " & Replace(CDbl(Vl_OutrasEnt), ",", ".") &
                                     "   ,VL_DESCONTO = " & Replace(CDbl(Vl_DescontoEnt), ",", ".") & _
                                     "WHERE CD_LANCAMENTO = " & Cod_LancamentoVenda
                        CnBanco.Execute(Str_Update)

                        ' Both calls run only after the UPDATE has executed, for the same launch
                        ' code.
                        Verifica_Regra_Impostos(Formulario, Cod_LancamentoVenda, 1)

                        Get_Regra_Base_Calculo_Impostos_Servicos(Cod_LancamentoVenda, 0)

                    End If
                End If

            End With

            ' State 1 is adStateOpen. Either recordset may never have been opened, for example
            ' when the invoice row is missing, so each one is closed only if open.
            If Rst_Nf_Fat.State = 1 Then Rst_Nf_Fat.Close()
            If Rst_Total_Nf_Fat.State = 1 Then Rst_Total_Nf_Fat.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the generated PDF in the RelatoriosPDF folder beside the executable and stores its
    ''' bytes in IM_DANFE of TBL_NOTAS_FATURAMENTO_DANFE, inserting the row when none exists for
    ''' CD_LANCAMENTO. Returns True only after Update succeeds. A missing file or any exception
    ''' leaves the default False.
    ''' </summary>
    Public Function ArmazenaDANFE_TabelaAuxiliar(ByVal Cod_Lancamento As String,
                                                 Optional Nr_Chave_NFE As String = "") As Boolean

        Try

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Gravação DANFE."

            Dim Nm_Arq_Danfe As String = String.Empty
            Dim sSQL As String = String.Empty

            Dim RST_ARMAZENA_DANFE As New ADODB.Recordset

            '********** VERIFICA SE EXISTE O ARQUIVO DO DANFE GERADO **********
            If Not String.IsNullOrEmpty(Nr_Chave_NFE) Then
                ' Names are tried in priority order: Danfe_ONLINE_, then Danfe_, then Relatorio_.
                ' Each is followed by the access key when one is passed, or by Variaveis.Sessao_ID
                ' otherwise, so key K is looked for first as Danfe_ONLINE_K.pdf. The first
                ' existing file wins.
                If File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Danfe_ONLINE_" & Nr_Chave_NFE & ".pdf") Then
                    Nm_Arq_Danfe = My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Danfe_ONLINE_" & Nr_Chave_NFE & ".pdf"
                ElseIf File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Danfe_" & Nr_Chave_NFE & ".pdf") Then
                    Nm_Arq_Danfe = My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Danfe_" & Nr_Chave_NFE & ".pdf"
                ElseIf File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Relatorio" & "_" & Nr_Chave_NFE & ".pdf") Then
                    Nm_Arq_Danfe = My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Relatorio" & "_" & Nr_Chave_NFE & ".pdf"
                End If
            Else
                If File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Danfe_ONLINE_" & Variaveis.Sessao_ID & ".pdf") Then
                    Nm_Arq_Danfe = My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Danfe_ONLINE_" & Variaveis.Sessao_ID & ".pdf"
                ElseIf File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Danfe_" & Variaveis.Sessao_ID & ".pdf") Then
                    Nm_Arq_Danfe = My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Danfe_" & Variaveis.Sessao_ID & ".pdf"
                ElseIf File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Relatorio" & "_" & Variaveis.Sessao_ID & ".pdf") Then
                    Nm_Arq_Danfe = My.Application.Info.DirectoryPath & "\RelatoriosPDF\" & "Relatorio" & "_" & Variaveis.Sessao_ID & ".pdf"
                End If
            End If

            If Trim(Nm_Arq_Danfe) <> "" Then

                With RST_ARMAZENA_DANFE
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' 3 is adUseClient, so RecordCount gives the actual row count for the
                    ' existence test below.
                    .CursorLocation = 3

                    sSQL = " SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_DANFE" &
                           " WHERE (CD_LANCAMENTO = " & Cod_Lancamento & ")"

                    .Open(Source:=sSQL, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockPessimistic)
                    sSQL = String.Empty

                    ' CD_USUARIO is written only on insert and keeps that value when the row is
                    ' overwritten later. CD_USUARIOAT and DT_ATUALIZACAO change on every save.
                    If .RecordCount <= 0 Then
                        .AddNew()

                        .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                    End If


                    Dim Fs_File As New FileStream(Nm_Arq_Danfe, FileMode.Open, FileAccess.Read)
                    ' The upper bound Length - 1 sizes the array to the whole file for a single
                    ' Read. A zero-length file gives an empty array.
                    Dim BLOB(0 To Fs_File.Length - 1) As Byte

                    'Ler DANFE do diretório gerado
                    Fs_File.Read(BLOB, 0, BLOB.Length)

                    'Gravar DANFE em Campo do tipo IMAGE - BLOB 
                    Fs_File.Close()

                    .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                    .Fields("IM_DANFE").Value = BLOB

                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                    .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario

                    .Update()
                    .Close()
                End With

                frm_Principal.st_Status.Text = "Aguarde... DANFE Gravado com Sucesso!."
                ArmazenaDANFE_TabelaAuxiliar = True
            End If

        Catch ex As Exception
            prj_PDV.Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Returns False only when the carteira has at least one linked payment method and the given
    ''' method is not among them. A carteira linked to methods 1 and 3 rejects 2, while a carteira
    ''' with no links accepts any method. Non-numeric codes and exceptions both leave the initial
    ''' True.
    ''' </summary>
    Public Function Get_Forma_Pagamento_Vinculada_Carteira(ByVal Cod_Carteira As String,
                                                           ByVal Cod_Forma_Pagamento As String) As Boolean

        Get_Forma_Pagamento_Vinculada_Carteira = True

        If Not IsNumeric(Cod_Carteira) Or Not IsNumeric(Cod_Forma_Pagamento) Then
            Get_Forma_Pagamento_Vinculada_Carteira = True
        Else

            Try
                Dim Rst_Carteira_Vinculada As New ADODB.Recordset
                Dim sSQL As String = String.Empty

                With Rst_Carteira_Vinculada
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    If .State = 1 Then .Close()

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Se Utiliza Formas de Pagamento Vinculadas à Carteira."
                    sSQL = "SELECT COUNT(*) AS QTD FROM TBL_FINANCEIRO_CARTEIRA_FORMAS_PAGAMENTO_VINCULADA" &
                           " WHERE CD_CARTEIRA = " & Cod_Carteira
                    Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", Rst_Carteira_Vinculada, sSQL)

                    ' COUNT(*) without GROUP BY always returns exactly one row, so QTD is read
                    ' without checking RecordCount.
                    If CInt(.Fields("QTD").Value) > 0 Then

                        ' The same recordset object is closed before being passed to
                        ' Abrir_RecordSet again with the second query.
                        If .State = 1 Then .Close()

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento Vinculada à Carteira."
                        sSQL = "SELECT CD_FORMA_PAGAMENTO FROM dbo.TBL_FINANCEIRO_CARTEIRA_FORMAS_PAGAMENTO_VINCULADA" &
                               " WHERE CD_CARTEIRA = " & Cod_Carteira &
                               " AND CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento
                        Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", Rst_Carteira_Vinculada, sSQL)

                        If .RecordCount <= 0 Then
                            Get_Forma_Pagamento_Vinculada_Carteira = False
                        End If
                    End If

                End With

                Rst_Carteira_Vinculada.Close()
                Rst_Carteira_Vinculada = Nothing

            Catch ex As Exception
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
            End Try
        End If

    End Function

    ''' <summary>
    ''' Returns True when Variaveis.Dt_Servidor_Login is later than the due date, unless
    ''' Variaveis.X_Altera_Orcamento_Vencido is True, which makes the result False. Text that IsDate
    ''' rejects also gives False. The comparison is strict, so a due date equal to the login date is
    ''' not overdue. X_Atualizar_Valor only adds a line to the message; no value is changed here.
    ''' </summary>
    Public Function Get_Lancamento_Vencido(ByVal Dt_Vencimento As String,
                                           ByVal Formulario As System.Windows.Forms.Form,
                                           ByVal X_Exibir_MSG As Boolean,
                                           ByVal X_Atualizar_Valor As Boolean) As Boolean
        Try

            Dim vMsgOrc_Vencido As String

            Get_Lancamento_Vencido = False

            vMsgOrc_Vencido = "ATENÇÃO... LANÇAMENTO ATUAL ENCONTRA-SE VENCIDO!"
            If X_Atualizar_Valor = True Then
                vMsgOrc_Vencido = vMsgOrc_Vencido & vbCrLf & "OS VALORES SERÃO ATUALIZADOS DE ACORDO COM O CADASTRO DE PRODUTOS."
            End If

            If Variaveis.X_Altera_Orcamento_Vencido = False Then
                If IsDate(Dt_Vencimento) = True Then
                    If CDate(Variaveis.Dt_Servidor_Login) > CDate(Dt_Vencimento) Then
                        If X_Exibir_MSG = True Then
                            MsgBox(vMsgOrc_Vencido, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        End If
                        Get_Lancamento_Vencido = True
                    End If
                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Returns False and sets an error on Controle only when the entity has an authorized-product
    ''' list in TBL_ENTIDADES_PRODUTOS_AUTORIZADOS and the product is missing from it. An entity
    ''' with no rows there, or a non-numeric entity code, allows any product. A True result does not
    ''' clear an earlier error on Controle.
    ''' </summary>
    Public Function Get_Produto_Autorizado(ByVal Cod_Entidade As String,
                                            ByVal Cod_Produto As String,
                                            ByVal Controle As System.Windows.Forms.Control,
                                            ByVal Formulario As System.Windows.Forms.Form) As Boolean

        Get_Produto_Autorizado = True

        Try
            If IsNumeric(Cod_Entidade) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Produto Autorizados Entidade."

                If Busca_Count("TBL_ENTIDADES_PRODUTOS_AUTORIZADOS", "CD_ENTIDADE = " & Cod_Entidade) > 0 Then

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Produto esta Autorizado para Entidade."
                    ' OrElse rejects a non-numeric product code directly, before it could be
                    ' concatenated into the count filter.
                    If Not IsNumeric(Cod_Produto) OrElse
                       Busca_Count("TBL_ENTIDADES_PRODUTOS_AUTORIZADOS", "CD_MATERIAL = " & Cod_Produto & " AND CD_ENTIDADE = " & Cod_Entidade) <= 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, Controle, "Produto não Autorizado para Entidade Atual!" & vbCrLf & "Verifique os Produto Autorizados do Cliente!")
                        Get_Produto_Autorizado = False
                    End If
                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try

    End Function

End Module
