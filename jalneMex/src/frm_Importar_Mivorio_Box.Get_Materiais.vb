' Loads every row of DBO.TBL_MATERIAIS from the CnBanco_Box connection into the form-level
' Lista_Produtos list, one Materiais_QE per row, and shows a loading message in the status bar
' while it runs. Get_Materiais replaces both Lista_Produtos and the shared TbPesquisa_Dados
' recordset on each call, so the list reflects only the latest load. Errors are not raised to the
' caller; they are passed to Procedures.Trata_Erros together with the method and form names.
Imports ADODB

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

#Region "Procedimentos - Produtos"
    ''' <summary>
    ''' Runs one SELECT over the whole table and copies each non-NULL column into a Materiais_QE
    ''' property by matching name. Each filled object is appended to Lista_Produtos before the
    ''' cursor moves to the next row.
    ''' </summary>
    Private Sub Get_Materiais()
        Try
            ' Created before the loop so the first row has an object to fill; every later row gets
            ' a fresh one at the end of the previous iteration.
            Dim Produto As New Materiais_QE
            ' A new list is built on every call. If the load fails partway, the list keeps the
            ' rows read before the error, because nothing clears it in the Catch.
            Lista_Produtos = New List(Of Materiais_QE)
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando Produtos - PE."
            ' Lets the status text repaint before the query blocks the UI thread. It also
            ' processes any other pending window messages at this point.
            System.Windows.Forms.Application.DoEvents()

            Dim StringSql As String

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                ' A client-side cursor fetches the whole result, so RecordCount gives the real row
                ' count rather than -1. ADO also gives client-side cursors a static cursor,
                ' whatever cursor type Open requests.
                .CursorLocation = CursorLocationEnum.adUseClient

                StringSql = "SELECT * FROM DBO.TBL_MATERIAIS"
                ' A read-only lock is enough here, since the rows are only copied into objects and
                ' never written back.
                .Open(StringSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                StringSql = String.Empty

                ' With an empty table the loop is skipped and Lista_Produtos stays empty but not
                ' Nothing.
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' A NULL column is skipped, so that property keeps the default of the
                        ' freshly created object. Fields() raises an error if the table lacks a
                        ' named column, and so does a value that cannot be assigned to its
                        ' property. Either error ends the whole load in the Catch.
                        If Not IsDBNull(.Fields("CD_MATERIAL").Value) Then Produto.CD_MATERIAL = .Fields("CD_MATERIAL").Value
                        If Not IsDBNull(.Fields("CD_UNIDADE").Value) Then Produto.CD_UNIDADE = .Fields("CD_UNIDADE").Value
                        If Not IsDBNull(.Fields("CD_SUBGRUPO").Value) Then Produto.CD_SUBGRUPO = .Fields("CD_SUBGRUPO").Value
                        If Not IsDBNull(.Fields("CD_TIPO_ITEM").Value) Then Produto.CD_TIPO_ITEM = .Fields("CD_TIPO_ITEM").Value
                        If Not IsDBNull(.Fields("CD_NATUREZA_DUF").Value) Then Produto.CD_NATUREZA_DUF = .Fields("CD_NATUREZA_DUF").Value
                        If Not IsDBNull(.Fields("CD_NATUREZA_FUF").Value) Then Produto.CD_NATUREZA_FUF = .Fields("CD_NATUREZA_FUF").Value
                        If Not IsDBNull(.Fields("CD_CODBARRA").Value) Then Produto.CD_CODBARRA = .Fields("CD_CODBARRA").Value
                        If Not IsDBNull(.Fields("CD_MARCA").Value) Then Produto.CD_MARCA = .Fields("CD_MARCA").Value
                        If Not IsDBNull(.Fields("CD_NCM").Value) Then Produto.CD_NCM = .Fields("CD_NCM").Value
                        If Not IsDBNull(.Fields("CD_GENERO").Value) Then Produto.CD_GENERO = .Fields("CD_GENERO").Value
                        If Not IsDBNull(.Fields("CD_IDENTIFICACAO").Value) Then Produto.CD_IDENTIFICACAO = .Fields("CD_IDENTIFICACAO").Value
                        If Not IsDBNull(.Fields("CD_ORIGEM").Value) Then Produto.CD_ORIGEM = .Fields("CD_ORIGEM").Value
                        If Not IsDBNull(.Fields("CD_LISTA_SERVICO").Value) Then Produto.CD_LISTA_SERVICO = .Fields("CD_LISTA_SERVICO").Value
                        If Not IsDBNull(.Fields("CD_INTELIGENTE").Value) Then Produto.CD_INTELIGENTE = .Fields("CD_INTELIGENTE").Value
                        If Not IsDBNull(.Fields("CD_CLASSIFICACAO").Value) Then Produto.CD_CLASSIFICACAO = .Fields("CD_CLASSIFICACAO").Value
                        If Not IsDBNull(.Fields("CD_MUNICIPIO_SERVICO").Value) Then Produto.CD_MUNICIPIO_SERVICO = .Fields("CD_MUNICIPIO_SERVICO").Value
                        If Not IsDBNull(.Fields("CD_CONTA_CTB").Value) Then Produto.CD_CONTA_CTB = .Fields("CD_CONTA_CTB").Value
                        If Not IsDBNull(.Fields("DS_MATERIAL").Value) Then Produto.DS_MATERIAL = .Fields("DS_MATERIAL").Value
                        If Not IsDBNull(.Fields("DS_MATERIAL_NF").Value) Then Produto.DS_MATERIAL_NF = .Fields("DS_MATERIAL_NF").Value
                        If Not IsDBNull(.Fields("DS_OBSNF").Value) Then Produto.DS_OBSNF = .Fields("DS_OBSNF").Value
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then Produto.DS_OBS = .Fields("DS_OBS").Value
                        If Not IsDBNull(.Fields("DS_CODIGO_TRIBUTACAO_NFSE").Value) Then Produto.DS_CODIGO_TRIBUTACAO_NFSE = .Fields("DS_CODIGO_TRIBUTACAO_NFSE").Value
                        If Not IsDBNull(.Fields("AL_ISS").Value) Then Produto.AL_ISS = .Fields("AL_ISS").Value
                        If Not IsDBNull(.Fields("AL_IPI").Value) Then Produto.AL_IPI = .Fields("AL_IPI").Value
                        If Not IsDBNull(.Fields("AL_ICMS_DENTRO_UF").Value) Then Produto.AL_ICMS_DENTRO_UF = .Fields("AL_ICMS_DENTRO_UF").Value
                        If Not IsDBNull(.Fields("NR_PERCENTUAL_COMISSAO").Value) Then Produto.NR_PERCENTUAL_COMISSAO = .Fields("NR_PERCENTUAL_COMISSAO").Value
                        If Not IsDBNull(.Fields("NR_ESTOQUE_DISPONIVEL").Value) Then Produto.NR_ESTOQUE_DISPONIVEL = .Fields("NR_ESTOQUE_DISPONIVEL").Value
                        If Not IsDBNull(.Fields("NR_ESTOQUE_RESERVADO").Value) Then Produto.NR_ESTOQUE_RESERVADO = .Fields("NR_ESTOQUE_RESERVADO").Value
                        If Not IsDBNull(.Fields("NR_ESTOQUE_MINIMO").Value) Then Produto.NR_ESTOQUE_MINIMO = .Fields("NR_ESTOQUE_MINIMO").Value
                        If Not IsDBNull(.Fields("NR_ESTOQUE_MAXIMO").Value) Then Produto.NR_ESTOQUE_MAXIMO = .Fields("NR_ESTOQUE_MAXIMO").Value
                        If Not IsDBNull(.Fields("NR_DIAS_REPOSICAO").Value) Then Produto.NR_DIAS_REPOSICAO = .Fields("NR_DIAS_REPOSICAO").Value
                        If Not IsDBNull(.Fields("NR_PESO_BRUTO").Value) Then Produto.NR_PESO_BRUTO = .Fields("NR_PESO_BRUTO").Value
                        If Not IsDBNull(.Fields("NR_PESO_LIQUIDO").Value) Then Produto.NR_PESO_LIQUIDO = .Fields("NR_PESO_LIQUIDO").Value
                        If Not IsDBNull(.Fields("NR_MARGEM_SITUACAO_TRIBUTARIA").Value) Then Produto.NR_MARGEM_SITUACAO_TRIBUTARIA = .Fields("NR_MARGEM_SITUACAO_TRIBUTARIA").Value
                        If Not IsDBNull(.Fields("NR_PERCENTUAL_RED_ICMS").Value) Then Produto.NR_PERCENTUAL_RED_ICMS = .Fields("NR_PERCENTUAL_RED_ICMS").Value
                        If Not IsDBNull(.Fields("NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES").Value) Then Produto.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES = .Fields("NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES").Value
                        If Not IsDBNull(.Fields("PR_INSS").Value) Then Produto.PR_INSS = .Fields("PR_INSS").Value
                        If Not IsDBNull(.Fields("PR_II").Value) Then Produto.PR_II = .Fields("PR_II").Value
                        If Not IsDBNull(.Fields("PR_IRRF").Value) Then Produto.PR_IRRF = .Fields("PR_IRRF").Value
                        If Not IsDBNull(.Fields("VL_CUSTO_REPOSICAO").Value) Then Produto.VL_CUSTO_REPOSICAO = .Fields("VL_CUSTO_REPOSICAO").Value
                        If Not IsDBNull(.Fields("VL_VENDA").Value) Then Produto.VL_VENDA = .Fields("VL_VENDA").Value
                        If Not IsDBNull(.Fields("VL_MINIMO_VENDA").Value) Then Produto.VL_MINIMO_VENDA = .Fields("VL_MINIMO_VENDA").Value
                        If Not IsDBNull(.Fields("VL_VALOR_PAUTA").Value) Then Produto.VL_VALOR_PAUTA = .Fields("VL_VALOR_PAUTA").Value
                        If Not IsDBNull(.Fields("NR_SITTRIBUTARIA_ECF").Value) Then Produto.NR_SITTRIBUTARIA_ECF = .Fields("NR_SITTRIBUTARIA_ECF").Value
                        If Not IsDBNull(.Fields("NR_INDICADOR_ARREDONDAMENTO").Value) Then Produto.NR_INDICADOR_ARREDONDAMENTO = .Fields("NR_INDICADOR_ARREDONDAMENTO").Value
                        If Not IsDBNull(.Fields("NR_INDICADOR_PRODUCAO").Value) Then Produto.NR_INDICADOR_PRODUCAO = .Fields("NR_INDICADOR_PRODUCAO").Value
                        If Not IsDBNull(.Fields("VL_MINIMO_RETENCAO_INSS").Value) Then Produto.VL_MINIMO_RETENCAO_INSS = .Fields("VL_MINIMO_RETENCAO_INSS").Value
                        If Not IsDBNull(.Fields("VL_MINIMO_RETENCAO_INSS_PF").Value) Then Produto.VL_MINIMO_RETENCAO_INSS_PF = .Fields("VL_MINIMO_RETENCAO_INSS_PF").Value
                        If Not IsDBNull(.Fields("VL_MINIMO_RETENCAO_ISS").Value) Then Produto.VL_MINIMO_RETENCAO_ISS = .Fields("VL_MINIMO_RETENCAO_ISS").Value
                        If Not IsDBNull(.Fields("VL_MINIMO_RETENCAO_ISS_PF").Value) Then Produto.VL_MINIMO_RETENCAO_ISS_PF = .Fields("VL_MINIMO_RETENCAO_ISS_PF").Value
                        If Not IsDBNull(.Fields("VL_MINIMO_RETENCAO_IRRF").Value) Then Produto.VL_MINIMO_RETENCAO_IRRF = .Fields("VL_MINIMO_RETENCAO_IRRF").Value
                        If Not IsDBNull(.Fields("VL_MINIMO_RETENCAO_IRRF_PF").Value) Then Produto.VL_MINIMO_RETENCAO_IRRF_PF = .Fields("VL_MINIMO_RETENCAO_IRRF_PF").Value
                        If Not IsDBNull(.Fields("AL_TRIBUTOS_NF").Value) Then Produto.AL_TRIBUTOS_NF = .Fields("AL_TRIBUTOS_NF").Value
                        If Not IsDBNull(.Fields("AL_TRIBUTOS_NF_IMPORTACAO").Value) Then Produto.AL_TRIBUTOS_NF_IMPORTACAO = .Fields("AL_TRIBUTOS_NF_IMPORTACAO").Value
                        If Not IsDBNull(.Fields("CD_NBS").Value) Then Produto.CD_NBS = .Fields("CD_NBS").Value
                        If Not IsDBNull(.Fields("NR_PERCENTUAL_LUCRO").Value) Then Produto.NR_PERCENTUAL_LUCRO = .Fields("NR_PERCENTUAL_LUCRO").Value
                        If Not IsDBNull(.Fields("X_INCENTIVO_FISCAL").Value) Then Produto.X_INCENTIVO_FISCAL = .Fields("X_INCENTIVO_FISCAL").Value
                        If Not IsDBNull(.Fields("X_SERVICO").Value) Then Produto.X_SERVICO = .Fields("X_SERVICO").Value
                        If Not IsDBNull(.Fields("X_RETEM_IRRF").Value) Then Produto.X_RETEM_IRRF = .Fields("X_RETEM_IRRF").Value
                        If Not IsDBNull(.Fields("X_RETEM_INSS").Value) Then Produto.X_RETEM_INSS = .Fields("X_RETEM_INSS").Value
                        If Not IsDBNull(.Fields("X_RETEM_COFINS").Value) Then Produto.X_RETEM_COFINS = .Fields("X_RETEM_COFINS").Value
                        If Not IsDBNull(.Fields("X_RETEM_PIS").Value) Then Produto.X_RETEM_PIS = .Fields("X_RETEM_PIS").Value
                        If Not IsDBNull(.Fields("X_RETEM_CSSL").Value) Then Produto.X_RETEM_CSSL = .Fields("X_RETEM_CSSL").Value
                        If Not IsDBNull(.Fields("X_ISENTO_COFINS").Value) Then Produto.X_ISENTO_COFINS = .Fields("X_ISENTO_COFINS").Value
                        If Not IsDBNull(.Fields("X_ISENTO_PIS").Value) Then Produto.X_ISENTO_PIS = .Fields("X_ISENTO_PIS").Value
                        If Not IsDBNull(.Fields("X_RETEM_ISS").Value) Then Produto.X_RETEM_ISS = .Fields("X_RETEM_ISS").Value
                        If Not IsDBNull(.Fields("X_EXIBIR_PDV").Value) Then Produto.X_EXIBIR_PDV = .Fields("X_EXIBIR_PDV").Value

                        ' Add stores a reference to this object, which is why a new instance must
                        ' follow before the next row is read.
                        Lista_Produtos.Add(Produto)

                        ' Without this line every list entry would be the same object, showing the
                        ' last row's values. Worse, a NULL column would silently keep the value
                        ' left by the previous row. For example, if row 1 has CD_NCM filled and
                        ' row 2 has it NULL, reusing the object would give row 2 row 1's NCM.
                        Produto = New Materiais_QE

                        ' Advancing here is the only thing that ends the loop; without it, EOF
                        ' never becomes true.
                        .MoveNext()
                    Loop
                End If

                ' Closed only on the success path; the Catch handles the case where an exception
                ' skips this line.
                .Close()

                ' Clearing the field after closing makes the Catch test below skip the Close when
                ' the error happens after this point.
                TbPesquisa_Dados = Nothing
            End With
        Catch ex As Exception
            ' State is a bitmask, so the adStateOpen bit is tested with And rather than equality.
            ' If Open itself failed, the bit is not set and Close is not called, which avoids a
            ' second error inside the handler.
            If TbPesquisa_Dados IsNot Nothing AndAlso (TbPesquisa_Dados.State And ObjectStateEnum.adStateOpen) <> 0 Then TbPesquisa_Dados.Close()
            ' The error message is combined with this method's name and the form name, then handed
            ' off. The exception is swallowed, so the caller continues with whatever
            ' Lista_Produtos holds, possibly a partial list.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

End Class
