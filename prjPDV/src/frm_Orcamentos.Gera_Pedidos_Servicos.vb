' Turns the record whose code is in lbl_Cod into a new row in TBL_PEDIDOS, copying its header from
' SEL_ORCAMENTOS, and then reads the current user's rows in TMP_IMPORTAR_LANCAMENTOS. Each service
' row becomes a line in TBL_PEDIDOS_SERVICOS, with a CME code picked by comparing the client's
' state with the branch's state, and a tax procedure runs for that line. Each distinct
' CD_IMPORTACAO met along the way gets status 2 in TBL_ORDEM_SERVICO, and its code is appended to
' the order's DS_OBS. The new order id is left in Codigo_Pesquisado for the caller. All statements
' go through the shared CnBanco connection, and progress is shown in frm_Principal's status bar.
' Two helpers read a state code for a given record from two views.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Management
Imports System.Reflection

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when there is nothing to import or when generation finishes. Returns False when
    ''' lbl_Cod is not numeric or a service has no numeric CME code. If an exception is caught,
    ''' Trata_Erros runs and the function ends with the Boolean default, False.
    ''' </summary>
    Private Function Gera_Pedidos_Servicos() As Boolean

        Try

            ' lbl_Cod.Text is spliced straight into the header SELECT further down, so a
            ' non-numeric value would produce invalid SQL.
            If IsNumeric(lbl_Cod.Text) = False Then
                Return False : Exit Function
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Serviço a Importar."
            Application.DoEvents()

            ' Only service rows (X_SERVICO = 1) of the current user count here. With none,
            ' Codigo_Pesquisado is set to 0 and the result is still True, so the caller sees
            ' success with no order created.
            If Busca_Count("TMP_IMPORTAR_LANCAMENTOS", "X_SERVICO = 1 AND CD_USUARIO = " & Codigo_Usuario) <= 0 Then
                Codigo_Pesquisado = 0
                Return True : Exit Function
            End If

            Dim Aliquota As String = 0
            Dim Aliquota_ISS As String = 0
            Dim Aliquota_ICMS As String = 0

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' Non-service rows of this user are purged before anything else. After this, the item
            ' loop below only meets service rows for this user.
            CnBanco.Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE X_SERVICO = 0 AND CD_USUARIO = " & Codigo_Usuario)

            ' Ajusta_NrItens runs after the purge, so whatever it does sees only the remaining
            ' service rows.
            Ajusta_NrItens()

            frm_Principal.st_Status.Text = "Buscando Fluxograma para Faturamento do Pedido."
            Application.DoEvents()

            Dim Cd_Status As String = ""

            ' When the company has a billing flow configured, the status of its item 1 is used.
            ' Otherwise a CD_STATUS greater than zero is taken from TBL_STATUS_GLOBAL.
            If Busca_Count("TBL_EMPRESAS_FLUXOGRAMA_FATURAMENTO", "CD_EMPRESA = " & Codigo_Empresa) > 0 Then

                frm_Principal.st_Status.Text = "Buscando Status Padrão Fluxograma do Pedido."
                Application.DoEvents()

                Cd_Status = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "CD_STATUS", "TBL_EMPRESAS_FLUXOGRAMA_FATURAMENTO" _
                                               , "CD_EMPRESA = " & Codigo_Empresa _
                                               & " AND CD_ITEM  = 1" _
                                               , "", "", False)
            Else

                frm_Principal.st_Status.Text = "Buscando Status."
                Application.DoEvents()

                Cd_Status = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "CD_STATUS", "TBL_STATUS_GLOBAL", "CD_STATUS > 0", "", "", False)
            End If

            ' Cd_Status is concatenated into the INSERT as a bare literal. An empty or non-numeric
            ' lookup result therefore falls back to status 1.
            If IsNumeric(Cd_Status) = False Then Cd_Status = "1"

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho Pedido - Serviços."
            Application.DoEvents()

            ' The header is copied from the SEL_ORCAMENTOS row matching lbl_Cod, with CD_ENTIDADE
            ' landing in CD_CLIENTE. Fixed values are written: origin 18, both user columns set to
            ' Codigo_Usuario, DS_IMPOSTOS 'Inclusos', DS_VALIDADE '10 Dias' and VL_COTACAO 0. If
            ' the view returns no row, nothing is inserted.
            CnBanco.Execute("INSERT INTO dbo.TBL_PEDIDOS(CD_EMPRESA, CD_FILIAL,     CD_STATUS,      CD_ORIGEM_DADOS, " _
                            & "CD_CLIENTE,  CD_FORMA_PAGAMENTO, CD_CARTEIRA, CD_FRETE, CD_TRANSPORTADOR, CD_PRAZO_ENTREGA," _
                            & " CD_VENDEDOR,     CD_USUARIO,              CD_USUARIOAT,        DS_IMPOSTOS," _
                            & " DS_OBS, DS_VALIDADE, DT_CADASTRO, DT_ATUALIZACAO, DT_EMISSAO, DT_ENTREGA, DS_ATENCAO, " _
                            & "VL_TOTAL, NR_ITENS, VL_COTACAO, VL_SERVICOS, " _
                            & "VL_MATERIAIS, CD_ORCAMENTO)" _
                            & " SELECT						 CD_EMPRESA, CD_FILIAL, " & Cd_Status & ", 18, " _
                            & "             CD_ENTIDADE, CD_FORMA_PAGAMENTO, CD_CARTEIRA, CD_FRETE, CD_TRANSPORTADOR, CD_PRAZO_ENTREGA, " _
                            & "CD_VENDEDOR, " & Codigo_Usuario & " , " & Codigo_Usuario & ", 'Inclusos',   " _
                            & "DS_OBS, '10 Dias',   DT_CADASTRO, DT_ATUALIZACAO, DT_EMISSAO, DT_ENTREGA, DS_ATENCAO, " _
                            & "VL_TOTAL, NR_ITENS, 0,          VL_SERVICOS, " _
                            & "VL_MATERIAIS, CD_ORCAMENTO" _
                            & " FROM dbo.SEL_ORCAMENTOS" _
                            & " WHERE CD_ORCAMENTO = " & lbl_Cod.Text)

            frm_Principal.st_Status.Text = "Aguarde Gerando Itens."
            Application.DoEvents()

            ' This id, read right after the header insert, is used for every service line, every
            ' tax procedure call and every DS_OBS update below.
            Dim Cd_Pedido As Long = Busca_Identity("DBO.TBL_PEDIDOS")

            Dim Cd_Importacao_Aux As String = ""

            If IsNumeric(Cd_Pedido) Then

                Dim Rst_Itens As New ADODB.Recordset
                Dim Sql As String
                Dim _Rst_Pesquisa As New ADODB.Recordset
                Dim Cd_Imposto As String

                ' One client-side recordset is reused for each service's CME lookup. It is closed
                ' after each lookup, so it can be reopened on the next row.
                _Rst_Pesquisa.ActiveConnection = CnBanco
                _Rst_Pesquisa.CursorLocation = CursorLocationEnum.adUseClient

                With Rst_Itens

                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Rows are ordered by CD_IMPORTACAO, so rows sharing an import code come out
                    ' together. The change check on Cd_Importacao_Aux relies on this to update
                    ' each service order only once.
                    Sql = "SELECT " _
                          & "CD_LANCAMENTO, " _
                          & "CD_ITEM, " _
                          & "CD_IMPORTACAO, " _
                          & "CD_TIPO_DOCUMENTO, " _
                          & "DS_MATERIAL, " _
                          & "CD_MATERIAL, " _
                          & "X_SERVICO " _
                          & "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " _
                          & "WHERE " _
                          & "(CD_USUARIO = " & Codigo_Usuario & ") " _
                          & "ORDER BY " _
                          & "CD_IMPORTACAO"

                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Name, Rst_Itens, Sql)

                    Sql = String.Empty

                    If .RecordCount > 0 Then

                        Dim Cd_Item As Integer = 1

                        .MoveFirst()

                        Dim Cd_CME As String = ""
                        Dim Ds_CME As String = ""
                        Dim Uf_Cliente As String = ""
                        Dim Uf_Filial As String = ""

                        ' The client's state is taken as the last two characters of lbl_Cliente.
                        ' For example, "ACME LTDA - SP" gives "SP". The branch's state comes from
                        ' the main form's status bar.
                        Uf_Cliente = Microsoft.VisualBasic.Right(lbl_Cliente.Text, 2)
                        Uf_Filial = frm_Principal.st_UF.Text

                        Do While .EOF = False

                            If Rst_Itens.Fields("X_SERVICO").Value = True Then

                                With _Rst_Pesquisa

                                    If .State = 1 Then .Close()

                                    Sql = "SELECT " _
                                    & "CD_CME_DUF, " _
                                    & "CD_CME_FUF, " _
                                    & "DS_CME_DUF, " _
                                    & "DS_CME_FUF " _
                                    & "FROM DBO.SEL_MATERIAIS " _
                                    & "WHERE " _
                                    & "(CD_MATERIAL = " & Rst_Itens.Fields("CD_MATERIAL").Value & ")"

                                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Name, _Rst_Pesquisa, Sql)
                                    Sql = String.Empty

                                    ' The same state on both sides selects the DUF columns;
                                    ' different states select the FUF columns. A NULL column
                                    ' becomes an empty string.
                                    If Uf_Cliente = Uf_Filial Then

                                        If IsDBNull(.Fields("CD_CME_DUF").Value) = False Then
                                            Cd_CME = _Rst_Pesquisa.Fields("CD_CME_DUF").Value
                                        Else
                                            Cd_CME = ""
                                        End If

                                        If IsDBNull(.Fields("DS_CME_DUF").Value) = False Then
                                            Ds_CME = _Rst_Pesquisa.Fields("DS_CME_DUF").Value
                                        Else
                                            Ds_CME = ""
                                        End If
                                    Else

                                        If IsDBNull(.Fields("CD_CME_FUF").Value) = False Then
                                            Cd_CME = _Rst_Pesquisa.Fields("CD_CME_FUF").Value
                                        Else
                                            Cd_CME = ""
                                        End If

                                        If IsDBNull(.Fields("DS_CME_FUF").Value) = False Then
                                            Ds_CME = _Rst_Pesquisa.Fields("DS_CME_FUF").Value
                                        Else
                                            Ds_CME = ""
                                        End If

                                    End If

                                    .Close()

                                End With


                                ' A service without a numeric CME code stops the whole generation
                                ' with a message and returns False. This method opens no
                                ' transaction, so the header and any lines already inserted are
                                ' not removed here.
                                If IsNumeric(Cd_CME) = False Then
                                    MsgBox("Natureza do Estoque do Serviço: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Serviços!" & vbNewLine & "Favor Verificar Configurações.", vbExclamation, My.Application.Info.Title)
                                    .Close()
                                    Rst_Itens = Nothing
                                    Return False : Exit Function
                                End If

                            End If

                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then

                                Cd_Imposto = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "AL_ICMS", "TMP_IMPORTAR_LANCAMENTOS" _
                                                                , "CD_IMPORTACAO = " _
                                                                & .Fields("CD_IMPORTACAO").Value _
                                                                & " AND CD_ITEM = " _
                                                                & Rst_Itens.Fields("CD_ITEM").Value _
                                                                & " AND CD_USUARIO = " _
                                                                & Codigo_Usuario, "", "", False)


                                ' The three rate variables are not declared in this method. They
                                ' are reset to "0,00" on every row, whichever branch runs, and the
                                ' service insert reads them after Get_Aliquota_Impostos has run.
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"


                            Else

                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"

                            End If


                            If Rst_Itens.Fields("X_SERVICO").Value = True Then

                                ' Receives the CME code chosen above and the material code of the
                                ' current row.
                                Call Get_Aliquota_Impostos(Cd_CME, Rst_Itens.Fields("CD_MATERIAL").Value)

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                Application.DoEvents()

                                ' Copies quantity, prices, ISS rate, descriptions and commission
                                ' from the temporary row matching this user and CD_ITEM. VL_TOTAL
                                ' is written both as the total and as the ISS base. Each rate goes
                                ' through CDbl and a comma-to-dot swap: under a comma-decimal
                                ' culture "2,5" becomes 2.5, is rendered as "2,5", and is sent as
                                ' 2.5. Quotes in Ds_CME are doubled. CLng on txt_Vendedor throws
                                ' when the field is not numeric, which lands in the Catch.
                                CnBanco.Execute("INSERT INTO DBO.TBL_PEDIDOS_SERVICOS " _
                                                & "(CD_PEDIDO, " _
                                                & "CD_ITEM, " _
                                                & "CD_VENDEDOR, " _
                                                & "CD_SERVICO, " _
                                                & "CD_USUARIO, " _
                                                & "CD_USUARIOAT, " _
                                                & "CD_CME, " _
                                                & "DS_CME, " _
                                                & "NR_QUANTIDADE, " _
                                                & "VL_UNITARIO, " _
                                                & "VL_TOTAL, " _
                                                & "VL_BASE_ISS, " _
                                                & "AL_ISS, " _
                                                & "AL_IRRF, " _
                                                & "AL_INSS, " _
                                                & "AL_CSLL, " _
                                                & "DS_SERVICO, " _
                                                & "DS_UNIDADE, " _
                                                & "PR_COMISSAO, " _
                                                & "DS_INFO_ADICIONAL_NFE, " _
                                                & "DT_ATUALIZACAO)" _
                                                & "SELECT " _
                                                & "" & Cd_Pedido & ", " _
                                                & "" & Cd_Item & ", " _
                                                & CLng(txt_Vendedor.Text) & ", " _
                                                & "CD_MATERIAL, " _
                                                & "" & Codigo_Usuario & ", " _
                                                & "" & Codigo_Usuario & ", " _
                                                & "" & Cd_CME & ", " _
                                                & "'" & Replace(Ds_CME, "'", "''") & "', " _
                                                & "NR_QUANTIDADE, " _
                                                & "VL_UNITARIO, " _
                                                & "VL_TOTAL, " _
                                                & "VL_TOTAL, " _
                                                & "AL_ISS, " _
                                                & "" & Replace(CDbl(Aliquota_IRRF), ",", ".") & ", " _
                                                & "" & Replace(CDbl(Aliquota_INSS), ",", ".") & ", " _
                                                & "" & Replace(CDbl(Aliquota_CSLL), ",", ".") & ", " _
                                                & "DS_MATERIAL, " _
                                                & "DS_UNIDADE, " _
                                                & "PR_COMISSAO, " _
                                                & "DS_OBS, " _
                                                & "GETDATE() " _
                                                & "FROM " _
                                                & "DBO.TMP_IMPORTAR_LANCAMENTOS " _
                                                & "WHERE " _
                                                & "CD_USUARIO = " & Codigo_Usuario & " AND " _
                                                & "CD_ITEM = " & Rst_Itens.Fields("CD_ITEM").Value & "")

                                Cd_Item = Cd_Item + 1

                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Impostos."
                                Application.DoEvents()

                                ' Cd_Item was already incremented, so Cd_Item - 1 is the line just
                                ' inserted. For example, the first service is inserted as 1,
                                ' Cd_Item becomes 2, and the procedure receives 1.
                                CnBanco.Execute("EXEC SP_CALCULA_IMPOSTOS_PEDIDOS_SERVICOS " & Cd_Pedido & ", " & (Cd_Item - 1) & ", " & Cd_CME & ", " & Rst_Itens.Fields("CD_MATERIAL").Value)

                            End If

                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then

                                ' This runs only when the import code differs from the previous
                                ' row's code. Because of the ORDER BY, each code is handled once
                                ' per run.
                                If Cd_Importacao_Aux <> .Fields("CD_IMPORTACAO").Value.ToString Then

                                    Cd_Importacao_Aux = .Fields("CD_IMPORTACAO").Value

                                    frm_Principal.st_Status.Text = "Atualizando Status da Ordem de Serviço."
                                    Application.DoEvents()

                                    ' The import code is used as the CD_ORDEM of
                                    ' TBL_ORDEM_SERVICO. That service order is set to status 2.
                                    CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & Cd_Importacao_Aux)

                                    ' Runs after the status update, on the same CD_ORDEM filter,
                                    ' so it acts on the row as just changed.
                                    Call GravarMD5(String.Format("CD_ORDEM = {0}", Cd_Importacao_Aux), "TBL_ORDEM_SERVICO", "")

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                    Application.DoEvents()

                                    ' Appends the code, padded with spaces, to the order's notes.
                                    ' For example, notes "Urgente" with code 57 become "Urgente 57
                                    ' ".
                                    CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS SET DS_OBS = DS_OBS + ' " & Cd_Importacao_Aux & " ' WHERE CD_PEDIDO = " & Cd_Pedido)


                                End If

                            End If

                            Application.DoEvents()

                            .MoveNext()

                        Loop

                    End If

                    .Close()
                    Rst_Itens = Nothing

                    _Rst_Pesquisa = Nothing
                End With
            End If
            ' Reached when the header and lines were generated. The caller reads the new order id
            ' from here.
            Codigo_Pesquisado = Cd_Pedido

            Return True : Exit Function

        Catch ex As Exception
            ' Reports the message together with the method name. No value is assigned here, so the
            ' function returns False.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Returns DS_UF for the given code from SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS. When no row is
    ''' found, reading the field at EOF raises an error, and the Catch returns an empty string after
    ''' reporting it.
    ''' </summary>
    Private Function Busca_UF_Cliente_Orcamentos(Cd_Lancamento As Long) As String

        Try
            Dim Rst_Pesquisa As New Recordset
            Dim Sql As String = ""

            With Rst_Pesquisa

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT " _
                & "DS_UF " _
                & "FROM DBO.SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS " _
                & "WHERE " _
                & "(CD_ORCAMENTO = " & Cd_Lancamento & ")"

                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Name, Rst_Pesquisa, Sql)

                Sql = String.Empty

                ' A NULL DS_UF cannot convert to String. It raises an error and ends in the Catch,
                ' giving "".
                Busca_UF_Cliente_Orcamentos = .Fields("DS_UF").Value

            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Name, Nothing)
            Busca_UF_Cliente_Orcamentos = ""
        End Try

    End Function

    ''' <summary>
    ''' Mirrors the client lookup above, but reads SEL_PESQUISA_UF_FILIAL_ORCAMENTOS. An error,
    ''' including a missing row, yields "" after Trata_Erros reports it.
    ''' </summary>
    Private Function Busca_UF_Filial_Orcamentos(Cd_Lancamento As Long) As String

        Try
            Dim Rst_Pesquisa As New Recordset
            Dim Sql As String = ""

            With Rst_Pesquisa

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT " _
                & "DS_UF " _
                & "FROM DBO.SEL_PESQUISA_UF_FILIAL_ORCAMENTOS " _
                & "WHERE " _
                & "(CD_ORCAMENTO = " & Cd_Lancamento & ")"

                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Name, Rst_Pesquisa, Sql)

                Sql = String.Empty

                Busca_UF_Filial_Orcamentos = .Fields("DS_UF").Value

            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Name, Nothing)
            Busca_UF_Filial_Orcamentos = ""
        End Try

    End Function

End Class
