' Two export routines on this form write pipe-delimited text reports from purchase data:
' Compras_Fornecedor groups received purchase entries by supplier, and Ordem_De_Compra_Produto
' groups purchase orders by material. Each run first rebuilds the current user's rows in a staging
' table: it deletes them, then copies matching rows from a reporting view using a filter built
' from the date, company and branch text boxes. A grouping recordset then walks the staged rows.
' For each group a second recordset is reopened over its detail rows, producing a header block
' (type 0), a group line (1), detail lines (2), a group subtotal (3) and a final total (9). Both
' routines share the form's progress bar, its tree view and the Variaveis.Ds_Nome_Arquivo path,
' and on error they close the writer before handing the message to Trata_Erros.
Option Explicit On

Imports ADODB
Imports System
Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Drawing.Color

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form


    Public Sub Compras_Fornecedor()

        ' Declared outside the Try so the Catch block can close a file that was already opened.
        Dim StreamWriter As System.IO.StreamWriter = Nothing

        Try

            Call Loading_Inicia()

            ' Being Static, the value survives between calls, but it is reassigned to Now on every
            ' call, so the elapsed time always measures the current run.
            Static Dt_Hora_Inicial As Date
            Dt_Hora_Inicial = Now
            Static Dt_Hora_Final As Date = Nothing
            Dim Dt_Hora_Decorrido As TimeSpan = New TimeSpan
            Dim Rst_Tabela_Pai_Aux As Recordset
            Dim Rst_Tabela_Filha_Aux As Recordset
            Dim Ds_Nome_Arquivo As String = String.Empty
            Dim Ds_SQL As String = String.Empty
            Dim Ds_Registro As String = String.Empty
            Dim Ds_Filtro As String = String.Empty
            Dim Vl_Entrada As Decimal = 0
            Dim Vl_Entrada_Aux As Decimal = 0
            Dim Vl_Total_Geral As Decimal = 0
            Dim Ds_Data_Hora As String

            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            ' Keeps entries with a positive code, an entry date between the two date boxes
            ' (formatted year-month-day) and status '2'. If either box holds text CDate cannot
            ' parse, an exception jumps to the Catch before any table is touched.
            Ds_Filtro = "(CD_ENTRADA > 0)" & _
                        " AND (DT_ENTRADA BETWEEN CONVERT(VARCHAR, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)" & _
                        " AND CONVERT(VARCHAR, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " & _
                        " AND (CD_STATUS = '2')"
            ' A blank or whitespace-only box adds no condition. Val reads only the leading number,
            ' so "12a" filters on 12, and text with no leading digits filters on 0.
            If Trim(txt_Empresa.Text).Length > 0 Then Ds_Filtro = Ds_Filtro & " AND CD_EMPRESA = " & CLng(Val(txt_Empresa.Text)) & ""
            If Trim(txt_Filial.Text).Length > 0 Then Ds_Filtro = Ds_Filtro & " AND CD_FILIAL = " & CLng(Val(txt_Filial.Text)) & ""

            ' Removing only this user's earlier rows keeps repeated runs from stacking duplicates,
            ' while staged rows with another CD_USUARIO stay in place.
            Call CnBanco.Execute("DELETE FROM DBO.TMP_COMPRAS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            ' The column lists pair up by position. CD_ENTIDADE lands in CD_FORNECEDOR,
            ' DS_NATUREZA in DS_NATUREZA_OPERACAO, VL_TOTAL in VL_TOTAL_PRODUTOS and VL_ICMS_SUBST
            ' in VL_ICMS_SUBSTITUICAO. NR_QUANTIDADE_PESO is computed as quantity times NR_INDICE,
            ' so adding a column means editing both lists in the same place.
            Call CnBanco.Execute("INSERT INTO DBO.TMP_COMPRAS(" & _
                                    "CD_USUARIO, " & _
                                    "         CD_ENTRADA, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_PLACA, CD_CME, CD_LOTE, CD_CONTA_CONTABIL, " & _
                                    "CD_FORNECEDOR, " & _
                                    "CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_EXTENSAO, DS_NATUREZA_OPERACAO, " & _
                                    "DT_EMISSAO, DT_ENTRADA, NR_DOCUMENTO, NR_QUANTIDADE, NR_QUANTIDADE_PESO, " & _
                                    "       VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_IPI, VL_FRETEAP, VL_FRETENF, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_FUNRURAL, " & _
                                    "NR_QUALIFICACAO_FORNECEDOR, DT_ACEITE_MERCADORIA, CD_USUARIO_CONFERENTE, CD_USUARIO_COMPRADOR, DS_OBSERVACAO_QUALIFICACAO, DS_LOGIN_CONFERENTE, DS_USUARIO_COMPRADOR" & _
                                    ") " & _
                                    "SELECT " & _
                                    "			     " & Codigo_Usuario & " , " & _
                                    "CD_ENTRADA, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_PLACA, CD_CME, CD_LOTE, CD_CONTA_CONTABIL, " & _
                                    "CD_ENTIDADE  , " & _
                                    "CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_EXTENSAO, DS_NATUREZA, " & _
                                    "	        DT_EMISSAO, DT_ENTRADA, NR_DOCUMENTO, NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, " & _
                                    "VL_UNITARIO, VL_TOTAL, " & _
                                    "	        VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " & _
                                    "	     VL_PIS, VL_COFINS, VL_IPI, VL_FRETEAP, VL_FRETENF, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_FUNRURAL, " & _
                                    "NR_QUALIFICACAO_FORNECEDOR, DT_ACEITE_MERCADORIA, CD_USUARIO_CONFERENTE, CD_USUARIO_COMPRADOR, DS_OBSERVACAO_QUALIFICACAO, DS_LOGIN_CONFERENTE, DS_USUARIO_COMPRADOR " & _
                                    "FROM DBO.SRE_REL_COMPRAS WHERE (" & Ds_Filtro & ")")

            'Montando Nome do Arquivo
            Ds_Data_Hora = Busca_DataHora_Servidor(1)
            ' Slashes are not allowed in Windows file names, so they become underscores before the
            ' text is used in the name.
            Ds_Data_Hora = Replace(Ds_Data_Hora, "/", "_")
            ' The name combines the period and the server time, so runs at different times produce
            ' separate files. The path goes into the shared Variaveis field, which the tree view
            ' reports at the end.
            Variaveis.Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Compras_Fornecedor__" & Dt_Inicial & "--" & Dt_Final & "___" & Ds_Data_Hora & ".txt"
            'Deletando arquivo Texto existente com mesmo nome
            If File.Exists(Variaveis.Ds_Nome_Arquivo) Then File.Delete(Variaveis.Ds_Nome_Arquivo)
            'Criando Arquivo Texto
            StreamWriter = File.CreateText(Variaveis.Ds_Nome_Arquivo)

            'Criando Recordset
            Rst_Tabela_Pai_Aux = New Recordset
            ' With a client-side cursor ADO fetches the whole result and gives a static snapshot,
            ' which is what makes RecordCount usable below even though adOpenDynamic is requested.
            Rst_Tabela_Pai_Aux.ActiveConnection = Variaveis.CnBanco
            Rst_Tabela_Pai_Aux.CursorLocation = CursorLocationEnum.adUseClient

            ' A single detail recordset is reused: it is opened once per supplier and must be
            ' closed before the next Open.
            Rst_Tabela_Filha_Aux = New Recordset
            Rst_Tabela_Filha_Aux.ActiveConnection = Variaveis.CnBanco
            Rst_Tabela_Filha_Aux.CursorLocation = CursorLocationEnum.adUseClient

            'Buscando os Dados  para Gerar o Arquivo
            With Rst_Tabela_Pai_Aux
                ' Lists each supplier once, taking its name from TBL_ENTIDADES. Because of the
                ' inner join, a supplier with no entity row is left out, and so are its entries,
                ' since details are read only for listed suppliers.
                Ds_SQL = " SELECT CD_ENTIDADE AS CD_FORNECEDOR, DS_ENTIDADE AS DS_FORNECEDOR " & _
                         "FROM TMP_COMPRAS COMP " & _
                         "INNER JOIN TBL_ENTIDADES ENTI " & _
                         "ON ENTI.CD_ENTIDADE = COMP.CD_FORNECEDOR " & _
                         "WHERE COMP .CD_USUARIO = " & Codigo_Usuario & " " & _
                         "GROUP BY CD_ENTIDADE, DS_ENTIDADE " & _
                         "ORDER BY CD_ENTIDADE"
                .Open(Ds_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                ' The header block is written only when there is data; otherwise the freshly
                ' created file is closed with no content and stays on disk.
                If .RecordCount > 0 Then

                    ' One progress step is taken per supplier, not per entry.
                    Progress_Bar.Maximum = .RecordCount

                    ' The four type-0 lines describe the columns of record types 1, 2, 3 and 9
                    ' written below.
                    Ds_Registro = "|0|1|CODIGO_FORNECEDOR|DESCRICAO_FORNECEDOR|"
                    Ds_Registro = Ds_Registro & vbNewLine & "|0|2|CODIGO_FILIAL|CODIGO_ENTRADA|NUMERO_DOCUMENTO|DESCRICAO_CARTEIRA|FORMA_PAGAMENTO|DATA_EMISSAO|DATA_ENTRADA|QUANTIDADE|"
                    Ds_Registro = Ds_Registro & vbNewLine & "|0|3|QUATIDADE_PRODUTOS|VALOR_TOTAL_COMPRAS_FORNECEDOR|"
                    Ds_Registro = Ds_Registro & vbNewLine & "|0|9|VALOR_TOTAL_COMPRAS|"
                    StreamWriter.WriteLine(Ds_Registro)

                Else
                    ' Exit Sub skips the Loading_Fim call after End Try, so this path closes the
                    ' recordset and the file and ends the loading display itself.
                    .Close()
                    StreamWriter.Close()
                    Call Loading_Fim()
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")
                    Exit Sub
                End If

                Vl_Entrada = 0

                .MoveFirst()

                Do While Not .EOF

                    ' Unlike the detail lines, the supplier line ends without a trailing pipe.
                    Ds_Registro = "|1|" & .Fields("CD_FORNECEDOR").Value & "|" & .Fields("DS_FORNECEDOR").Value
                    StreamWriter.WriteLine(Ds_Registro)
                    Progress_Bar.Value += 1

                    With Rst_Tabela_Filha_Aux
                        ' The inner joins supply the wallet and payment-form descriptions. An
                        ' entry whose codes match neither table is dropped from both the detail
                        ' lines and the supplier subtotal. Rows come ordered by document number.
                        Ds_SQL = "SELECT CD_FILIAL, CD_ENTRADA, NR_DOCUMENTO, DS_CARTEIRA, DS_FORMA_PAGAMENTO, DT_EMISSAO, DT_ENTRADA, NR_QUANTIDADE, VL_TOTAL_PRODUTOS " & _
                                    " FROM TMP_COMPRAS COMP " & _
                                    "INNER JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO FORMPAG " & _
                                    " ON FORMPAG.CD_FORMA_PAGAMENTO = COMP.CD_FORMA_PAGAMENTO " & _
                                    "INNER JOIN TBL_FINANCEIRO_CARTEIRA CART" & _
                                   " ON CART.CD_CARTEIRA = COMP.CD_CARTEIRA " & _
                                   " WHERE COMP.CD_USUARIO = " & Codigo_Usuario & " AND CD_FORNECEDOR = " & Rst_Tabela_Pai_Aux.Fields("CD_FORNECEDOR").Value & "" & " ORDER BY NR_DOCUMENTO "
                        .Open(Ds_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        ' On an empty result EOF is already true, the loop is skipped and the
                        ' subtotal comes out as "|3|0|0".
                        If .RecordCount > 0 Then .MoveFirst()
                        Vl_Entrada_Aux = 0
                        Vl_Entrada = 0
                        Do While Not .EOF
                            Ds_Registro = "|2|"
                            Ds_Registro = Ds_Registro & .Fields("CD_FILIAL").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("CD_ENTRADA").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("NR_DOCUMENTO").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("DS_CARTEIRA").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("DS_FORMA_PAGAMENTO").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("DT_EMISSAO").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("DT_ENTRADA").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("NR_QUANTIDADE").Value
                            Ds_Registro = Ds_Registro & "|"
                            StreamWriter.WriteLine(Ds_Registro)

                            Ds_Registro = String.Empty

                            Vl_Entrada += .Fields("VL_TOTAL_PRODUTOS").Value
                            Vl_Entrada_Aux += .Fields("NR_QUANTIDADE").Value

                            .MoveNext()
                        Loop

                        Vl_Total_Geral += +Vl_Entrada

                        ' CStr formats with the current culture, so the decimal separator in the
                        ' file follows the machine's regional settings.
                        Ds_Registro = "|3|" & CStr(Vl_Entrada_Aux) & "|" & CStr(Vl_Entrada)
                        StreamWriter.WriteLine(Ds_Registro)

                    End With


                    ' Closing here, before the parent advances, frees the shared detail recordset
                    ' for the next supplier.
                    Rst_Tabela_Filha_Aux.Close()
                    .MoveNext()
                Loop
            End With
            Ds_Registro = "|9|" & CStr(Vl_Total_Geral) & "|"
            StreamWriter.WriteLine(Ds_Registro)

            Dt_Hora_Final = Now
            Dt_Hora_Decorrido = Dt_Hora_Final.Subtract(Dt_Hora_Inicial)

            'liberando memoria
            Rst_Tabela_Pai_Aux.Close()

            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            ' Nodes are appended without clearing, so each run adds its own block ending in an
            ' empty node.
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Variaveis.Ds_Nome_Arquivo & "")
            TreeView.Nodes.Add("Tempo decorrido: " & Dt_Hora_Decorrido.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            'Fechando arquivo texto
            StreamWriter.Close()

        Catch ex As System.Exception
            ' Fecha arquivo texto
            If StreamWriter IsNot Nothing Then StreamWriter.Close()
            Call Loading_Fim()
            ' The message passed on combines the exception text with this method's name, obtained
            ' through reflection.
            Call Trata_Erros((ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name), Me.Name)

        End Try

        ' Runs after both normal completion and the Catch block, but not after the early Exit Sub
        ' for an empty period.
        Call Loading_Fim()

    End Sub
    Public Sub Ordem_De_Compra_Produto()

        Dim StreamWriter As System.IO.StreamWriter = Nothing

        Try

            Call Loading_Inicia()

            Static Dt_Hora_Inicial As Date
            Dt_Hora_Inicial = Now
            Static Dt_Hora_Final As Date = Nothing
            Dim Dt_Hora_Decorrido As TimeSpan = New TimeSpan
            Dim Rst_Tabela_Pai_Aux, Rst_Tabela_Filha_Aux As Recordset

            Dim Ds_Nome_Arquivo As String = String.Empty
            Dim Ds_SQL As String = String.Empty
            Dim Ds_Registro As String = String.Empty
            Dim Ds_Filtro As String = String.Empty
            Dim Vl_Entrada As Decimal = 0
            Dim Vl_Diferenca As Decimal = 0
            Dim Vl_Total_Geral As Decimal = 0
            Dim Qt_Produto_Aux As Decimal = 0
            Dim Ds_Data_Hora As String
            Dim Sta_Alteracao_VB As Boolean = True

            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            ' DT_EMISSAO is turned into year-month-day text (style 23) and compared with the two
            ' bounds as text; both sides share that format, so text order matches date order.
            ' Unlike the supplier export, no status condition is applied.
            Ds_Filtro = "(CD_ORDEM_COMPRA > 0)" & _
                        " AND (CONVERT(VARCHAR, DT_EMISSAO, 23) BETWEEN CONVERT(VARCHAR, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)" & _
                        " AND CONVERT(VARCHAR, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) "

            If Trim(txt_Empresa.Text).Length > 0 Then Ds_Filtro = Ds_Filtro & " AND CD_EMPRESA = " & CLng(Val(txt_Empresa.Text)) & ""
            If Trim(txt_Filial.Text).Length > 0 Then Ds_Filtro = Ds_Filtro & " AND CD_FILIAL = " & CLng(Val(txt_Filial.Text)) & ""

            Call CnBanco.Execute("DELETE FROM DBO.TMP_COMPRAS_ORDEM_COMPRA WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            ' Columns are copied under the same names, in the same order in both lists, with only
            ' CD_USUARIO added in front.
            Call CnBanco.Execute("INSERT INTO DBO.TMP_COMPRAS_ORDEM_COMPRA(" & _
                                                        "CD_USUARIO, " & _
                                                        "         CD_ORDEM_COMPRA, CD_STATUS, CD_ITEM, CD_CENTRO_CUSTO, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, " & _
                                                        "CD_ENTIDADE, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, " & _
                        "DS_MATERIAL, DS_UNIDADE, " & _
                                                        "DT_EMISSAO, DT_RECEBIMENTO, DT_ENTREGA_PREVISTA, " & _
                                                        "NR_QUANTIDADE, " & _
                                                        "VL_UNITARIO, VL_TOTAL, " & _
                                                        "VL_FRETE) " & _
                                                        "SELECT " & _
                        "			                  " & Codigo_Usuario & " , " & _
                                                        "CD_ORDEM_COMPRA, CD_STATUS, CD_ITEM, CD_CENTRO_CUSTO, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, " & _
                                                        "CD_ENTIDADE, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, " & _
                                                        "DS_MATERIAL, DS_UNIDADE, " & _
                                                        "DT_EMISSAO, DT_RECEBIMENTO, DT_ENTREGA_PREVISTA, " & _
                                                        "NR_QUANTIDADE, " & _
                                                        "VL_UNITARIO, VL_TOTAL, " & _
                                                        "VL_FRETE " & _
                                                        "FROM DBO.SRE_REL_COMPRAS_ORDEM_COMPRA WHERE (" & Ds_Filtro & ")")

            'Montando Nome do Arquivo
            Ds_Data_Hora = Busca_DataHora_Servidor(1)
            Ds_Data_Hora = Replace(Ds_Data_Hora, "/", "_")
            Variaveis.Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Ordem_de_Compra__" & Dt_Inicial & "--" & Dt_Final & "___" & Ds_Data_Hora & ".txt"
            'Deletando arquivo Texto existente com mesmo nome
            If File.Exists(Variaveis.Ds_Nome_Arquivo) Then File.Delete(Variaveis.Ds_Nome_Arquivo)
            'Criando Arquivo Texto
            StreamWriter = File.CreateText(Variaveis.Ds_Nome_Arquivo)

            'Criando Recordset
            Rst_Tabela_Pai_Aux = New Recordset
            Rst_Tabela_Pai_Aux.ActiveConnection = Variaveis.CnBanco
            Rst_Tabela_Pai_Aux.CursorLocation = CursorLocationEnum.adUseClient

            Rst_Tabela_Filha_Aux = New Recordset
            Rst_Tabela_Filha_Aux.ActiveConnection = Variaveis.CnBanco
            Rst_Tabela_Filha_Aux.CursorLocation = CursorLocationEnum.adUseClient

            'Buscando os Dados  para Gerar o Arquivo
            With Rst_Tabela_Pai_Aux
                ' Groups by material alone, without a join, so every staged material is counted in
                ' the progress bar even if it yields no detail rows.
                Ds_SQL = " SELECT CD_MATERIAL FROM TMP_COMPRAS_ORDEM_COMPRA WHERE CD_USUARIO = " & Codigo_Usuario & " GROUP BY CD_MATERIAL " & _
                         "ORDER BY CD_MATERIAL "
                .Open(Ds_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                If .RecordCount > 0 Then

                    Progress_Bar.Maximum = .RecordCount

                    Ds_Registro = "|0|1|CODIGO_MATERIAL|DESCRICAO_MATERIAL|"
                    Ds_Registro = Ds_Registro & vbNewLine & "|0|2|CODIGO_FILIAL|CODIGO_ORDEM_COMPRA|CODIGO_ENTIDADE|DESCRICAO_ENTIDADE|QUANTIDADE|VALOR_TOTAL|"
                    Ds_Registro = Ds_Registro & vbNewLine & "|0|3|QUATIDADE_FINAL|VALOR_TOTAL|"
                    Ds_Registro = Ds_Registro & vbNewLine & "|0|9|QUATIDADE_TOTAL_PRODUTOS|VALOR_TOTAL_FINAL|"
                    StreamWriter.WriteLine(Ds_Registro)

                Else
                    .Close()
                    StreamWriter.Close()
                    Call Loading_Fim()
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")
                    Exit Sub
                End If

                .MoveFirst()

                Do While Not .EOF

                    Sta_Alteracao_VB = True

                    Progress_Bar.Value += 1

                    With Rst_Tabela_Filha_Aux
                        ' The join with TBL_ENTIDADES supplies DS_ENTIDADE. An order whose entity
                        ' code has no match is dropped from the detail lines and from the
                        ' material's totals.
                        Ds_SQL = " SELECT * FROM TMP_COMPRAS_ORDEM_COMPRA A" & _
                                 " INNER JOIN TBL_ENTIDADES B ON A.CD_ENTIDADE = B.CD_ENTIDADE" & _
                                 " WHERE A.CD_USUARIO = " & Codigo_Usuario & " AND CD_MATERIAL = " & Rst_Tabela_Pai_Aux.Fields("CD_MATERIAL").Value & " ORDER BY CD_MATERIAL "
                        .Open(Ds_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        If .RecordCount > 0 Then .MoveFirst()
                        Qt_Produto_Aux = 0
                        Vl_Entrada = 0
                        Do While Not .EOF

                            ' The material fields are read from the detail row because the
                            ' grouping query returns only the code.
                            If Sta_Alteracao_VB Then

                                Ds_Registro = "|1|" & .Fields("CD_MATERIAL").Value & "|" & .Fields("DS_MATERIAL").Value
                                StreamWriter.WriteLine(Ds_Registro)

                                Sta_Alteracao_VB = False

                            End If

                            Ds_Registro = "|2|"
                            Ds_Registro = Ds_Registro & .Fields("CD_FILIAL").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("CD_ORDEM_COMPRA").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("CD_ENTIDADE").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("DS_ENTIDADE").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("NR_QUANTIDADE").Value
                            Ds_Registro = Ds_Registro & "|"
                            Ds_Registro = Ds_Registro & .Fields("VL_TOTAL").Value
                            Ds_Registro = Ds_Registro & "|"

                            Vl_Entrada += .Fields("VL_TOTAL").Value
                            Qt_Produto_Aux += .Fields("NR_QUANTIDADE").Value

                            StreamWriter.WriteLine(Ds_Registro)

                            .MoveNext()

                        Loop

                        Ds_Registro = "|3|" & CStr(Qt_Produto_Aux) & "|" & CStr(Vl_Entrada) & ""
                        StreamWriter.WriteLine(Ds_Registro)

                        Vl_Total_Geral += +Vl_Entrada
                        Vl_Diferenca += +Qt_Produto_Aux

                    End With


                    Rst_Tabela_Filha_Aux.Close()

                    .MoveNext()

                Loop

            End With


            ' Quantity comes first and value second, in the order set by the type-0 header for
            ' record 9.
            Ds_Registro = "|9|" & CStr(Vl_Diferenca) & "|" & CStr(Vl_Total_Geral) & ""
            StreamWriter.WriteLine(Ds_Registro)

            Dt_Hora_Final = Now
            Dt_Hora_Decorrido = Dt_Hora_Final.Subtract(Dt_Hora_Inicial)

            'liberando memoria
            Rst_Tabela_Pai_Aux.Close()

            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Variaveis.Ds_Nome_Arquivo & "")
            TreeView.Nodes.Add("Tempo decorrido: " & Dt_Hora_Decorrido.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            'Fechando arquivo texto
            StreamWriter.Close()

        Catch ex As System.Exception
            ' Fecha arquivo texto
            If StreamWriter IsNot Nothing Then StreamWriter.Close()
            Call Loading_Fim()
            Call Trata_Erros((ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name), Me.Name)

        End Try

        ' As in the supplier export, this runs after success or after the Catch block, but not on
        ' the empty-period exit.
        Call Loading_Fim()

    End Sub

End Class
