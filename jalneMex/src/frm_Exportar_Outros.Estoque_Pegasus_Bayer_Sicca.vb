' Exports data from the form's filter fields to text files through three export routines, plus a
' SQL query builder and a code-list validator. Each routine first runs all of its field checks
' through Provider_Erro, then asks Verifica_ErrorProvider once and stops with a message if any
' field was flagged. The stock routine fills a per-user temporary table from
' SEL_MATERIAIS_ESTOQUE, reads it back and writes semicolon-separated lines itself. The other two
' routines clamp the final date to today and hand the file writing to GeradorAccera or
' GeradorSicca. They share the form's controls, CnBanco and Codigo_Usuario, and each success path
' logs the output folder, elapsed time and a success line to TreeView.
Imports System
Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Reflection
Imports nMivorio.IntegradorAccera
Imports nMivorio.IntegradorSicca
Imports ADODB
Imports nMivorio.Utils
Imports nMivorio.Configuracoes.Configuracoes
Imports System.Text.RegularExpressions

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "Montagem SQL"


    ''' <summary>
    ''' Builds one row per item of a point-of-sale record with status code 2 whose brand name
    ''' matches the LIKE pattern below. The inner joins drop any sale that lacks a customer, city,
    ''' payment form or branch entity. Unit and seller are left joins, so those columns can come
    ''' back NULL.
    ''' </summary>
    Private Function montarSQLCupomDow() As String
        Dim SQL = New System.Text.StringBuilder()
        SQL.Append("SELECT ENTIDADEFILIAL.NR_CPFCNPJ AS cnpj, ENTIDADEFILIAL.DS_ENTIDADE AS razaoSocial, TBL_PDV.NR_CUPOM_FISCAL AS numeroDocumento, '000' AS serieDocumento, ")
        SQL.Append("TBL_PDV.DT_LANCAMENTO AS dataEmissao, 1 AS tipoOperacao, TBL_FINANCEIRO_FORMAS_PAGAMENTO.CD_TIPO_PAGAMENTO AS formaPagamento, TBL_ENTIDADES.NR_CPFCNPJ AS cpfcnpjCliente, ")
        ' DATALENGTH counts bytes of the stored value. An 11-byte document gives '0', and a
        ' 14-byte one gives '1'. A NULL makes the WHEN unknown and also falls to '1'.
        SQL.Append("CASE WHEN DATALENGTH(TBL_ENTIDADES.NR_CPFCNPJ) = 11 THEN '0' ELSE '1' END AS tipoCliente, TBL_ENTIDADES.DS_ENTIDADE AS razaoSocialCliente, TBL_ENTIDADES.NR_IE AS ieCliente, TBL_ENTIDADES.NR_TELEFONE AS telefoneCliente, ")
        SQL.Append("TBL_ENTIDADES.DS_EMAIL AS emailCliente, TBL_ENTIDADES.NR_CEP AS cepCliente, TBL_ENDERECO_CIDADES.CD_RAIS AS codigoMunicipioCliente, TBL_ENDERECO_CIDADES.DS_UF AS ufCliente, TBL_ENDERECO_CIDADES.DS_CIDADE AS municipioCliente, ")
        SQL.Append("TBL_ENTIDADES.DS_ENDERECO AS enderecoCliente, TBL_ENTIDADES.NR_NUMERO AS numeroEnderecoCliente, TBL_ENTIDADES.DS_COMPLEMENTO AS complementoEnderecoCliente, TBL_ENTIDADES.DS_BAIRRO AS bairroCliente, ")
        SQL.Append("TBL_ENTIDADES.NR_TELEFONE AS telefoneCliente, TBL_MATERIAIS.CD_MATERIAL AS codigoProduto, TBL_MATERIAIS.DS_MATERIAL AS descricaoProduto, TBL_PDV_ITENS.DS_CFOP AS descricaoCFOP, ")
        ' TOP 1 keeps this a scalar subquery. When several CFOP rows match on either the in-state
        ' or out-of-state code, the one with the lowest CD_CFOP wins. No match yields NULL.
        SQL.Append("(SELECT TOP 1 TBL_CFOP.DS_NATUREZA_RESUMIDA FROM TBL_CFOP WHERE (TBL_CFOP.DS_CFOP_DENTRO = TBL_PDV_ITENS.DS_CFOP OR TBL_CFOP.DS_CFOP_FORA = TBL_PDV_ITENS.DS_CFOP) ORDER BY CD_CFOP ASC) AS naturezaOperacao, ")
        SQL.Append("TBL_MATERIAIS_UNIDADE.DS_ABREVIATURA AS unidadeMedida, TBL_PDV_ITENS.NR_QUANTIDADE AS quantidadeFaturada, TBL_PDV_ITENS.VL_TOTAL AS valorTotal, TBL_PDV_ITENS.VL_DESCONTO_ITEM AS valorDesconto, ")
        SQL.Append("TBL_PDV_ITENS.VL_UNITARIO AS valorUnitario, VENDEDOR.DS_ENTIDADE AS nomeVendedor, VENDEDOR.NR_CPFCNPJ as cpfcnpjVendedor, TBL_PDV.CD_FILIAL, TBL_PDV.CD_EMPRESA, TBL_MATERIAIS.X_ATIVO ")
        SQL.Append("FROM TBL_PDV ")
        SQL.Append("INNER JOIN TBL_PDV_ITENS ON TBL_PDV.CD_PDV = TBL_PDV_ITENS.CD_PDV ")
        SQL.Append("INNER JOIN TBL_MATERIAIS ON TBL_MATERIAIS.CD_MATERIAL = TBL_PDV_ITENS.CD_MATERIAL ")
        SQL.Append("INNER JOIN TBL_MATERIAIS_MARCA ON TBL_MATERIAIS_MARCA.CD_MARCA = TBL_MATERIAIS.CD_MARCA ")
        SQL.Append("INNER JOIN TBL_EMPRESAS_FILIAIS ON TBL_EMPRESAS_FILIAIS.CD_FILIAL = TBL_PDV.CD_FILIAL ")
        ' TBL_ENTIDADES is joined three times under different names: ENTIDADEFILIAL for the
        ' branch, the bare name for the customer and VENDEDOR for the seller.
        SQL.Append("INNER JOIN TBL_ENTIDADES ENTIDADEFILIAL ON ENTIDADEFILIAL.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE ")
        SQL.Append("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_PDV.CD_CLIENTE ")
        SQL.Append("INNER JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE ")
        SQL.Append("INNER JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO ON TBL_FINANCEIRO_FORMAS_PAGAMENTO.CD_FORMA_PAGAMENTO = TBL_PDV.CD_FORMA_PAGAMENTO ")
        SQL.Append("LEFT JOIN TBL_MATERIAIS_UNIDADE ON TBL_MATERIAIS_UNIDADE.CD_UNIDADE = TBL_MATERIAIS.CD_UNIDADE ")
        SQL.Append("LEFT JOIN TBL_ENTIDADES VENDEDOR ON VENDEDOR.CD_ENTIDADE = TBL_PDV.CD_VENDEDOR ")
        SQL.Append("WHERE TBL_MATERIAIS_MARCA.DS_MARCA LIKE '%DOW%' AND TBL_PDV.CD_STATUS = 2")

        Return SQL.ToString()
    End Function

    ''' <summary>
    ''' Accepts one or more unsigned integers separated by semicolons, with spaces allowed around
    ''' each. "12; 34 ;5" passes, while "12;;34", "12;", "-1" and "1.5" fail. Callers check only
    ''' non-blank text, because the stock routine splices this text into SQL by turning each
    ''' semicolon into an OR.
    ''' </summary>
    Private Function Lista_Codigos_Valida(ByVal Texto As String) As Boolean
        Return Regex.IsMatch(Texto, "^\s*\d+\s*(;\s*\d+\s*)*$")
    End Function

#End Region


#Region "Gerar Arquivos"

    ''' <summary>
    ''' Writes Estoque.txt in the chosen folder from stock rows matching the optional product,
    ''' subgroup, brand, group, branch and company filters.
    ''' </summary>
    Private Sub Gerar_Arquivo_Estoque_Pegasus()
        Dim ArquivoNome As String = "Estoque.txt"
        Dim CaminhoArquivo As String = txt_Caminho_Arquivo.Text
        Dim Arquivo As StreamWriter
        Dim RsEstoque As Recordset = Nothing

        Try
            ' Append is False, so an existing Estoque.txt is overwritten. ASCII encoding turns
            ' non-ASCII characters in descriptions into '?'. The writer is opened before
            ' validation, so every exit path below closes it.
            Arquivo = New StreamWriter(Path.Combine(CaminhoArquivo, ArquivoNome), False, Encoding.ASCII)

            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            ' The list filters are optional, and blank text skips both the check and the filter.
            If Trim(txt_Produto.Text) <> "" AndAlso Not Lista_Codigos_Valida(txt_Produto.Text) Then Call Provider_Erro(ErrorProvider, txt_Produto, "Código de Produto inválido.")
            If Trim(txt_SubGrupo.Text) <> "" AndAlso Not Lista_Codigos_Valida(txt_SubGrupo.Text) Then Call Provider_Erro(ErrorProvider, txt_SubGrupo, "Código de SubGrupo inválido.")
            If Trim(txt_Marca.Text) <> "" AndAlso Not Lista_Codigos_Valida(txt_Marca.Text) Then Call Provider_Erro(ErrorProvider, txt_Marca, "Código de Marca inválido.")
            If txt_Grupo.Text.Trim <> "" AndAlso Not Lista_Codigos_Valida(txt_Grupo.Text) Then Call Provider_Erro(ErrorProvider, txt_Grupo, "Código de Grupo inválido.")

            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Arquivo.Close()
                Exit Sub
            End If

            ' The always-true seed condition lets every optional filter below be appended with a
            ' leading AND.
            Dim CLAUSULA As String = "(CD_MATERIAL > 0)"

            ' Branch and company filter only when numeric. Non-numeric text is ignored without an
            ' error.
            If IsNumeric(txt_Filial.Text) Then
                CLAUSULA = CLAUSULA & " AND (CD_FILIAL = " & txt_Filial.Text & ")"
            End If

            If IsNumeric(txt_Empresa.Text) Then
                CLAUSULA = CLAUSULA & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
            End If

            If Trim(txt_Produto.Text) <> "" Then
                ' Text "10;20" becomes " AND (CD_MATERIAL = 10 OR CD_MATERIAL = 20)". The outer
                ' parentheses keep the OR group inside the AND chain.
                CLAUSULA = CLAUSULA & " AND (CD_MATERIAL = " & Replace(txt_Produto.Text, ";", " OR CD_MATERIAL = ") & ")"
            End If

            If Trim(txt_SubGrupo.Text) <> "" Then
                CLAUSULA = CLAUSULA & " AND (CD_SUBGRUPO = " & Replace(txt_SubGrupo.Text, ";", " OR CD_SUBGRUPO = ") & ")"
            End If

            If Trim(txt_Marca.Text) <> "" Then
                CLAUSULA = CLAUSULA & " AND (CD_MARCA = " & Replace(txt_Marca.Text, ";", " OR CD_MARCA = ") & ")"
            End If
            If txt_Grupo.Text.Trim <> "" Then
                ' Same semicolon-to-OR expansion as the other list filters, built with
                ' String.Format.
                CLAUSULA += String.Format(" AND (CD_GRUPO = {0})", txt_Grupo.Text.Replace(";", " OR CD_GRUPO = "))
            End If

            st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."

            ' Lets the status label repaint before the blocking database calls.
            Application.DoEvents()

            ' The temporary table holds rows for many users keyed by CD_USUARIO. Clearing only
            ' this user's rows keeps a rerun from duplicating data and leaves other users' rows
            ' alone.
            CnBanco.Execute("DELETE FROM DBO.TMP_PEGASUS_ESTOQUE WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            st_Status.Text = "Aguarde... Gerando Inventário de Estoque."

            Application.DoEvents()

            Dim SqlInsertTMP As New System.Text.StringBuilder()
            SqlInsertTMP.AppendLine("INSERT INTO DBO.TMP_PEGASUS_ESTOQUE (CD_USUARIO, CD_MATERIAL, CD_FILIAL, DS_MATERIAL, CD_SUBGRUPO, DS_SUBGRUPO, DS_FILIAL, NR_ESTOQUE_ATUAL)")
            ' Copies the filtered rows on the server. The user code is a literal column, and
            ' NR_ESTOQUE_DISPONIVEL is stored as NR_ESTOQUE_ATUAL.
            SqlInsertTMP.AppendLine(String.Format("SELECT                         {0}, CD_MATERIAL, CD_FILIAL, DS_MATERIAL, CD_SUBGRUPO, DS_SUBGRUPO, DS_FILIAL, NR_ESTOQUE_DISPONIVEL", Codigo_Usuario))
            SqlInsertTMP.AppendLine(String.Format("  FROM SEL_MATERIAIS_ESTOQUE WHERE ({0})", CLAUSULA))

            CnBanco.Execute(SqlInsertTMP.ToString())

            CLAUSULA = String.Empty

            ' When the user has no rows, the else branch closes the writer, leaving an empty
            ' Estoque.txt and no TreeView report.
            If Busca_RecordCount("TMP_PEGASUS_ESTOQUE", "CD_USUARIO = " & Codigo_Usuario) Then

                RsEstoque = New Recordset
                Dim SQL As String = ""

                ' The start time is taken afresh on every run, so the elapsed time covers only
                ' this run.
                Dim DtInicio As Date = Now

                RsEstoque.ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real count, which sizes the
                ' progress bar and is shown in the final report.
                RsEstoque.CursorLocation = CursorLocationEnum.adUseClient

                ' Sorting by material and then branch keeps each material's branch lines together
                ' in the file.
                SQL = "SELECT * FROM DBO.TMP_PEGASUS_ESTOQUE WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_MATERIAL, CD_FILIAL"

                RsEstoque.Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If RsEstoque.RecordCount > 0 Then

                    RsEstoque.MoveFirst()

                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = RsEstoque.RecordCount

                    ' Each line looks like "00000123;0000045;desc;2;'-';0000045;" for material
                    ' 123, stock 45 and branch 2. The quotes around the dash are literal, and the
                    ' stock appears twice. Format rounds fractional stock, so 45.6 prints as
                    ' 0000046.
                    Do While Not RsEstoque.EOF

                        Arquivo.Write(Format(CDbl(RsEstoque.Fields("CD_MATERIAL").Value), "00000000"))
                        Arquivo.Write(";")
                        Arquivo.Write(Format(CDbl(RsEstoque.Fields("NR_ESTOQUE_ATUAL").Value), "0000000"))
                        Arquivo.Write(";")
                        Arquivo.Write(RsEstoque.Fields("DS_MATERIAL").Value)
                        Arquivo.Write(";")
                        Arquivo.Write(RsEstoque.Fields("CD_FILIAL").Value)
                        Arquivo.Write(";")
                        Arquivo.Write("'-'")
                        Arquivo.Write(";")
                        Arquivo.Write(Format(CDbl(RsEstoque.Fields("NR_ESTOQUE_ATUAL").Value), "0000000"))
                        Arquivo.Write(";")
                        Arquivo.WriteLine("")
                        ' Ends equal to Maximum, because there is one step per record.
                        ProgressBar.Value += 1
                        RsEstoque.MoveNext()
                    Loop
                End If ' rs.RecordCount > 0 then

                ' Static keeps the variable between calls, but it is reassigned at once, so each
                ' run measures its own duration.
                Static DtFim As Date
                DtFim = Now
                Dim TS As TimeSpan = DtFim.Subtract(DtInicio)

                TreeView.Nodes.Add("Informações Arquivo Estoque.")
                TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & ArquivoNome)
                ' Both figures are the whole elapsed time in different units, not a split: 90
                ' seconds prints as "1.500000 minutos e 90.000000 segundos".
                TreeView.Nodes.Add("Tempo decorrido: " & TS.TotalMinutes.ToString("0.000000") & " minutos e " & TS.TotalSeconds.ToString("0.000000") & " segundos") 'Msg com o tempo decorrido.
                TreeView.Nodes.Add("Número de Produtos Gerados: " & RsEstoque.RecordCount)
                TreeView.Nodes.Add("Operação Concluída com Sucesso.")
                TreeView.Nodes.Add("")

                'Zerando a Data
                DtInicio = Now
                TS = DtInicio.Subtract(DtInicio)
                TS = Nothing

                ArquivoNome = String.Empty
                CaminhoArquivo = String.Empty

                ' Closing flushes the buffered lines to disk.
                Arquivo.Close()

                If RsEstoque.State = ConnectionState.Open Then RsEstoque.Close()

                RsEstoque = Nothing

                ProgressBar.Visible = False
            Else
                Arquivo.Close()
            End If

        Catch ex As Exception
            ' On failure, the file keeps whatever lines were already flushed. The error text
            ' passed to Trata_Erros carries the current method's name.
            If Arquivo IsNot Nothing Then Arquivo.Dispose()
            Arquivo = Nothing
            If RsEstoque IsNot Nothing AndAlso RsEstoque.State = ConnectionState.Open Then RsEstoque.Close()
            RsEstoque = Nothing
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Produces files through GeradorAccera for one company over the date range, using the
    ''' company's document number read from TBL_EMPRESAS.
    ''' </summary>
    Private Sub Gerar_Arquivos_Bayer()
        Try
            If Not IsDate(txt_DtInicial.Text) Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            ' The company must be a single integer, with surrounding spaces allowed. All three
            ' checks run so that every bad field is flagged.
            If Not Regex.IsMatch(txt_Empresa.Text, "^\s*\d+\s*$") Then Call Provider_Erro(ErrorProvider, txt_Empresa, "Código de Empresa inválido.")

            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            ' The implicit conversion is reached only after IsDate passed. A final date after
            ' today is written back to the box as today, and the generator later reads the box
            ' again with CDate, so the clamp takes effect.
            Dim dataFinal As Date = txt_DtFinal.Text
            If dataFinal.CompareTo(Now.Date) > 0 Then txt_DtFinal.Text = Now.Date.ToString("dd/MM/yyyy")

            Dim RsEmpresas As New Recordset
            Dim SQL As String = ""

            ' One generator carries the output folder and is reused for every company row.
            Dim geradorAccera As New GeradorAccera With {.CaminhoArquivos = txt_Caminho_Arquivo.Text}

            Dim DtInicio As Date = Now

            ' The loading indicator starts only after validation, so the early exit above needs no
            ' Loading_Fim.
            Call Loading_Inicia()

            RsEmpresas.ActiveConnection = CnBanco
            RsEmpresas.CursorLocation = CursorLocationEnum.adUseClient

            SQL = "SELECT NR_CNPJCPF FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text

            RsEmpresas.Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            SQL = String.Empty

            ' With no matching company nothing is generated, but the success report below is still
            ' added.
            If RsEmpresas.RecordCount > 0 Then

                RsEmpresas.MoveFirst()

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = RsEmpresas.RecordCount

                Do While Not RsEmpresas.EOF

                    ' The two status texts are set back to back, with DoEvents letting each one
                    ' show.
                    st_Status.Text = "Gerando posição de estoque para produtos."

                    Application.DoEvents()

                    st_Status.Text = "Gerando arquivos texto Bayer."

                    Application.DoEvents()

                    Dim objCryptografia As Cryptografia = New Cryptografia
                    ' The stored NR_CNPJCPF is passed through Decifra, and the resulting text is
                    ' what the generator receives.
                    Dim cpfCnpjEmpresa As String = objCryptografia.Decifra(CStr(RsEmpresas.Fields("NR_CNPJCPF").Value)).ToString

                    geradorAccera.GerarArquivos(cpfCnpjEmpresa, txt_Empresa.Text, CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text))

                    RsEmpresas.MoveNext()
                Loop

            End If

            Static DtFim As Date
            DtFim = Now
            Dim TS As TimeSpan = DtFim.Subtract(DtInicio)

            TreeView.Nodes.Add("Arquivos Gerados: " & txt_Caminho_Arquivo.Text)
            TreeView.Nodes.Add("Tempo decorrido: " & TS.TotalMinutes.ToString("0.000000") & " minutos e " & TS.TotalSeconds.ToString("0.000000") & " segundos") 'Msg com o tempo decorrido.
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            'Zerando a Data
            DtInicio = Now
            TS = DtInicio.Subtract(DtInicio)
            TS = Nothing

            If RsEmpresas.State = ConnectionState.Open Then RsEmpresas.Close()

            RsEmpresas = Nothing

            ' Paired with Loading_Inicia here and again in the catch block, so the indicator is
            ' ended on both paths.
            Call Loading_Fim()

        Catch ex As Exception
            Call Loading_Fim()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Produces a file through GeradorSicca for one company and branch over the date range, using
    ''' that branch's document number.
    ''' </summary>
    Private Sub GerarArquivoSicca()
        Try
            If Not IsDate(txt_DtInicial.Text) Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "Data inicial é obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "Data final é obrigatória.")
            If Not Regex.IsMatch(txt_Empresa.Text, "^\s*\d+\s*$") Then Call Provider_Erro(ErrorProvider, txt_Empresa, "Código de empresa inválido.")
            ' Unlike the stock routine, the branch is required here and must be a single integer.
            If Not Regex.IsMatch(txt_Filial.Text, "^\s*\d+\s*$") Then Call Provider_Erro(ErrorProvider, txt_Filial, "Código de filial inválido.")

            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem campos que ainda não foram válidados. Favor corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            Dim dataFinal As Date = txt_DtFinal.Text
            If dataFinal.CompareTo(Now.Date) > 0 Then txt_DtFinal.Text = Now.Date.ToString("dd/MM/yyyy")

            Dim cnpj As String

            Dim DtInicio As Date = Now

            ' Reads the branch's document number from SEL_EMPRESAS_FILIAIS. The replacements below
            ' strip the mask characters, so "12.345.678/0001-99" becomes "12345678000190".
            cnpj = Busca_Campo_Tabela(Me.Name, "NR_CPFCNPJ", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text, "")
            cnpj = Replace(cnpj, ".", "")
            cnpj = Replace(cnpj, "/", "")
            cnpj = Replace(cnpj, "-", "")

            ' Started after the lookup. If the lookup throws, the catch block still calls
            ' Loading_Fim.
            Call Loading_Inicia()

            Dim gerador = New GeradorSicca()

            ' CInt accepts the surrounding spaces that the regex allowed. The dates are re-read
            ' from the boxes, so a clamped final date is used.
            gerador.GerarArquivo(cnpj, CInt(txt_Empresa.Text), CInt(txt_Filial.Text), CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), txt_Caminho_Arquivo.Text)

            Static DtFim As Date
            DtFim = Now
            Dim TS As TimeSpan = DtFim.Subtract(DtInicio)

            TreeView.Nodes.Add("Arquivos Gerados:   " & txt_Caminho_Arquivo.Text)
            TreeView.Nodes.Add("Tempo decorrido: " & TS.TotalMinutes.ToString("0.000000") & " minutos e " & TS.TotalSeconds.ToString("0.000000") & " segundos") 'Msg com o tempo decorrido.
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            'Zerando a Data
            DtInicio = Now
            TS = DtInicio.Subtract(DtInicio)
            TS = Nothing
            ' Ends the loading indicator on success. The catch block does the same on failure.
            Call Loading_Fim()
        Catch ex As Exception
            Call Loading_Fim()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


#End Region

End Class
