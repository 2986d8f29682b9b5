' Imports a pipe-delimited text file into the database, line by line, creating client entities and
' daily current-account entries. Importar_Arquivo_Lcto_Diario first validates the branch and
' company fields, then reads every line and dispatches on its first field. A lines insert a
' missing client and have the import service build its chart of accounts. C lines insert a missing
' daily entry and pass its key to Contabilizar, which runs accounting when the system settings
' enable it. Retorna_Dados_Produto is a separate material lookup that returns its results through
' ByRef arguments, and all recordsets share the CnBanco connection with client-side cursors.
Imports ADODB
Imports System.ComponentModel
Imports TalneTix.BD
Imports TalneTix.BD.Tabelas
Imports TalneTix.Enumerador
Imports TalneTix.Negocios
Imports TalneTix.Negocios.Importacoes
Imports Ninject


Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

#Region "Importação de Arquivo Lançamento Diário"

    ''' <summary>
    ''' Runs the whole import on the UI thread, and the DoEvents calls after each status change keep
    ''' the status and progress bars repainting. Every record is written with its own Update and
    ''' this method opens no transaction around them, so rows saved before a failing line stay
    ''' written when the Catch block reports the error.
    ''' </summary>
    Private Sub Importar_Arquivo_Lcto_Diario()

        ' Both checks only mark the control through the ErrorProvider. The exit below happens once
        ' Verifica_ErrorProvider finds any marked control, so the file is never read while either
        ' field is non-numeric.
        If Not IsNumeric(txt_Filial.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        If Not IsNumeric(txt_Empresa.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation + vbOKOnly, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Dim Ln_Produtos() As String
        Dim Ln As String

        Dim Sql As String = ""
        ' Rr holds client rows from A lines and Rr_EnderEmprestimo holds daily entries from C
        ' lines. Each is closed and reopened for every line, and the Finally block closes
        ' whichever one is still open.
        Dim Rr_EnderEmprestimo As ADODB.Recordset = New ADODB.Recordset
        Dim Rr As ADODB.Recordset = New ADODB.Recordset

        Dim Mk As New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA") 'CNPJ (Alfanúmerico)
        Dim Mk1 As New MaskedTextProvider("999\.999\.999\-99") 'CPF
        Dim Mk2 As New MaskedTextProvider("99999\-999") 'CEP

        Dim Cpf As String = String.Empty
        Dim Cnpj As String = String.Empty

        ' Dt_Emissao records the start time and is used only for the elapsed-time node added after
        ' the loop.
        Dim Dt_Emissao As Date = Now
        Dim CodigoEntidade As String = String.Empty
        Dim Nr_ContaCorrente As String = String.Empty
        Dim NumeroContaCorrente As String = String.Empty
        Dim NumeroContaCorrenteDV As String = String.Empty
        Dim DataLcto As String = String.Empty
        Dim DataContabil As String = String.Empty
        Dim CD_LANCAMENTO As String = String.Empty
        Dim ValorEntrada As String = String.Empty
        Dim TipoEntradaSaida As String = String.Empty

        Rr.ActiveConnection = CnBanco
        Rr.CursorLocation = CursorLocationEnum.adUseClient

        Rr_EnderEmprestimo.ActiveConnection = CnBanco
        Rr_EnderEmprestimo.CursorLocation = CursorLocationEnum.adUseClient

        Try
            Call Loading_Inicia()

            Dim Node_Filial As New TreeNode

            'Adciona no 'treeview' a identificação da filial que está sendo importada.
            Node_Filial = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = Node_Filial
            ' Lines are decoded with Encoding.Default rather than an explicit encoding, so
            ' accented text depends on that default. The progress maximum is the total line count
            ' because every line advances the bar, whatever its type.
            Ln_Produtos = IO.File.ReadAllLines(txt_Caminho_Arquivo.Text, System.Text.Encoding.Default)
            Dim CodCidade As String = "0"
            Dim Dt_Nascimento As String = String.Empty

            ProgressBar.Value = 0 'Inicia Barra de Progresso
            ProgressBar.Maximum = Ln_Produtos.Length 'Indica Tamanho da Barra de Progresso

            ' For Each evaluates Ln_Produtos once, so reassigning that same variable to the split
            ' fields inside the loop does not change which lines are visited.
            For Each Ln In Ln_Produtos

                ' After splitting on "|" the fields are zero-based, with field 0 as the record
                ' type. A line with fewer fields than the indexes read below raises
                ' IndexOutOfRangeException, which ends the whole import through the Catch block.
                Ln_Produtos = Split(Ln.ToString, "|")

                ' Only A and C lines do any work. E and any other type just advance the progress
                ' bar.
                Select Case Ln_Produtos(0)

                    Case "A"

                        If Rr.State = 1 Then Rr.Close()

                        st_Status.Text = "Aguarde... Pesquisando Cliente - " & Trim(Ln_Produtos(1))
                        System.Windows.Forms.Application.DoEvents()

                        ' Dt_Nascimento holds field 3 with dots, hyphens and slashes removed, so
                        ' 11.222.333/0001-44 becomes 11222333000144. It is compared with
                        ' NR_CPFCNPJ after DBO.LIMPAR_CNPJ_ALFANUMERICO, so stored masked values
                        ' still match.
                        Dt_Nascimento = Replace(Replace(Replace(Ln_Produtos(3), ".", ""), "-", ""), "/", "")

                        Sql = "SELECT * FROM DBO.TBL_ENTIDADES WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(Dt_Nascimento, "'", "''") & "'"

                        ' The client-side cursor makes RecordCount usable right after Open, and
                        ' the existence test below depends on it.
                        Rr.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        Sql = String.Empty

                        ' Existing clients are left untouched. Nothing is updated for them, and a
                        ' chart of accounts is generated only for clients inserted here.
                        If Rr.RecordCount <= 0 Then
                            st_Status.Text = "Aguarde... Gravando Cliente - " & Trim(Ln_Produtos(1))
                            System.Windows.Forms.Application.DoEvents()

                            Rr.AddNew()

                            Rr.Fields("DS_ENTIDADE").Value = Trim(Ln_Produtos(1))
                            Rr.Fields("DS_FANTASIA").Value = Trim(Ln_Produtos(2))
                            ' The length is taken on the field after punctuation is
                            ' removed. More than 11 characters selects the 14-position CNPJ mask,
                            ' otherwise the 11-digit CPF mask. The stored value carries the mask
                            ' literals, for example 12345678901 becomes 123.456.789-01.
                            If Len(Trim(Dt_Nascimento)) > 11 Then
                                Mk.Set(Trim(Ln_Produtos(3)))
                                Cnpj = Mk.ToString
                            Else
                                Mk1.Set(Trim(Ln_Produtos(3)))
                                Cnpj = Mk1.ToString
                            End If

                            Rr.Fields("NR_CPFCNPJ").Value = Cnpj
                            Rr.Fields("DS_ENDERECO").Value = Trim(Ln_Produtos(6))

                            ' Field 4 goes through the 99999-999 mask before it is stored.
                            Mk2.Set(Trim(Ln_Produtos(4)))
                            Rr.Fields("NR_CEP").Value = Mk2.ToString
                            st_Status.Text = "Aguarde... Verificando Cidade do Cliente - " & Trim(Ln_Produtos(1))
                            System.Windows.Forms.Application.DoEvents()

                            ' Field 5 must be an integer, because Long.Parse with the invariant
                            ' culture throws FormatException otherwise and ends the import. The
                            ' city is linked only when the lookup yields a positive code;
                            ' otherwise CD_CIDADE is left unset.
                            CodCidade = Busca_Campo_Tabela(Me.Name, "CD_CIDADE", "DBO.TBL_ENDERECO_CIDADES", "CD_RAIS = " & Long.Parse(Trim(Ln_Produtos(5)), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture), "")
                            If CodCidade > 0 Then
                                Rr.Fields("CD_CIDADE").Value = CodCidade
                            End If

                            ' Blank optional fields 7, 8, 9 and 11 to 14 are stored as NULL. Field
                            ' 10, NR_IE, is stored as given, even when blank.
                            If Trim(Ln_Produtos(7)) = "" Then
                                Rr.Fields("NR_NUMERO").Value = DBNull.Value
                            Else
                                Rr.Fields("NR_NUMERO").Value = Trim(Ln_Produtos(7))
                            End If

                            If Trim(Ln_Produtos(8)) = "" Then
                                Rr.Fields("DS_COMPLEMENTO").Value = DBNull.Value
                            Else
                                Rr.Fields("DS_COMPLEMENTO").Value = Trim(Ln_Produtos(8))
                            End If

                            If Trim(Ln_Produtos(9)) = "" Then
                                Rr.Fields("DS_BAIRRO").Value = DBNull.Value
                            Else
                                Rr.Fields("DS_BAIRRO").Value = Trim(Ln_Produtos(9))
                            End If

                            Rr.Fields("NR_IE").Value = Trim(Ln_Produtos(10))

                            If Trim(Ln_Produtos(11)) = "" Then
                                Rr.Fields("NR_INSCMUNICIPAL").Value = DBNull.Value
                            Else
                                Rr.Fields("NR_INSCMUNICIPAL").Value = Trim(Ln_Produtos(11))
                            End If

                            If Trim(Ln_Produtos(12)) = "" Then
                                Rr.Fields("NR_DDD").Value = DBNull.Value
                            Else
                                Rr.Fields("NR_DDD").Value = Trim(Ln_Produtos(12))
                            End If

                            If Trim(Ln_Produtos(13)) = "" Then
                                Rr.Fields("NR_TELEFONE").Value = DBNull.Value
                            Else
                                Rr.Fields("NR_TELEFONE").Value = Trim(Ln_Produtos(13))
                            End If

                            If Trim(Ln_Produtos(14)) = "" Then
                                Rr.Fields("DS_EMAIL").Value = DBNull.Value
                            Else
                                Rr.Fields("DS_EMAIL").Value = Trim(Ln_Produtos(14))
                            End If

                            ' New rows are flagged as active clients and stamped with the current
                            ' user, Dt_Atual and the branch typed on the form.
                            Rr.Fields("X_CLIENTE").Value = 1
                            Rr.Fields("X_ATIVO").Value = 1
                            Rr.Fields("CD_USUARIO").Value = Codigo_Usuario
                            Rr.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            Rr.Fields("DT_ATUALIZACAO").Value = Dt_Atual
                            Rr.Fields("CD_FILIAL").Value = txt_Filial.Text
                            Rr.Update()

                            ' Runs only after Update succeeds. It receives the masked document,
                            ' the trimmed name from field 1, and Codigo_Empresa rather than the
                            ' company typed in txt_Empresa.
                            _servicoImportacao.GerarPlanoContabilCliente(Cnpj, Trim(Ln_Produtos(1)), Codigo_Empresa)

                        End If

                    Case "C"

                        If Rr_EnderEmprestimo.State = 1 Then Rr_EnderEmprestimo.Close()

                        st_Status.Text = "Aguarde... Pesquisando Cliente"
                        System.Windows.Forms.Application.DoEvents()

                        ' Field 1 is compared directly with the cleaned stored document, so it
                        ' must arrive unpunctuated. The client must already exist, either from an
                        ' earlier run or from an A line earlier in the same file.
                        CodigoEntidade = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(Trim(Ln_Produtos(1)), "'", "''") & "'", "")
                        Nr_ContaCorrente = Trim(Ln_Produtos(10))

                        ' Field 8 chooses the direction. When it is numeric the line is an inflow,
                        ' with its value in field 6; otherwise it is an outflow, with its value in
                        ' field 7. The comma becomes a dot, so 1500,75 is searched and written as
                        ' 1500.75.
                        If IsNumeric(Trim(Ln_Produtos(8))) Then
                            ValorEntrada = Replace(Trim(Ln_Produtos(6)), ",", ".")
                            TipoEntradaSaida = "VL_ENTRADA"
                        Else
                            ValorEntrada = Replace(Trim(Ln_Produtos(7)), ",", ".")
                            TipoEntradaSaida = "VL_SAIDA"
                        End If

                        ' Checks for a duplicate with the same entity, the same document number
                        ' from field 10, and the same amount in the column chosen above. Any match
                        ' causes the line to be skipped.
                        Sql = "SELECT * " & _
                              "FROM TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " & _
                              "WHERE CD_ENTIDADE = " & CodigoEntidade & " " & _
                              " AND NR_DOCUMENTO = '" & Replace(Nr_ContaCorrente, "'", "''") & "'" & _
                              " AND " & TipoEntradaSaida & " = '" & Replace(ValorEntrada, "'", "''") & "'"

                        Rr_EnderEmprestimo.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        Sql = String.Empty

                        If Rr_EnderEmprestimo.RecordCount <= 0 Then
                            st_Status.Text = "Aguarde... Gravando Lançamento - " & Trim(Ln_Produtos(5))
                            System.Windows.Forms.Application.DoEvents()

                            Rr_EnderEmprestimo.AddNew()

                            Rr_EnderEmprestimo.Fields("CD_ENTIDADE").Value = CodigoEntidade

                            st_Status.Text = "Aguarde... Pesquisando Conta Corrente"
                            System.Windows.Forms.Application.DoEvents()

                            ' The last character of field 2 is taken as the check digit, so 123456
                            ' splits into 12345 and 6. A one-character field leaves an empty
                            ' number, which is replaced by the whole field, so 7 gives number 7
                            ' and digit 7. An empty field 2 makes Substring throw and ends the
                            ' import.
                            NumeroContaCorrente = Trim(Ln_Produtos(2)).Substring(0, Trim(Ln_Produtos(2)).Length - 1)

                            If NumeroContaCorrente = "" Then
                                NumeroContaCorrente = Trim(Ln_Produtos(2))
                            End If

                            NumeroContaCorrenteDV = Trim(Ln_Produtos(2)).Substring(Trim(Ln_Produtos(2)).Length - 1)
                            Sql = "NR_CONTACORRENTE = '" & Replace(NumeroContaCorrente, "'", "''") & "' AND NR_CONTACORRENTE_DV = '" & Replace(NumeroContaCorrenteDV, "'", "''") & "'"

                            CD_LANCAMENTO = Busca_Campo_Tabela(Me.Name, "CD_CONTA_CORRENTE", "TBL_FINANCEIRO_CONTA_CORRENTE", Sql, "")
                            Sql = String.Empty
                            ' When no account matches, the raw field 2 is stored in
                            ' CD_CONTA_CORRENTE in place of a key.
                            If IsNumeric(CD_LANCAMENTO) Then
                                Rr_EnderEmprestimo.Fields("CD_CONTA_CORRENTE").Value = CD_LANCAMENTO
                            Else
                                Rr_EnderEmprestimo.Fields("CD_CONTA_CORRENTE").Value = Trim(Ln_Produtos(2))
                            End If


                            Rr_EnderEmprestimo.Fields("CD_HISTORICO").Value = Trim(Ln_Produtos(3))


                            ' After slashes and dots are removed, fields 4 and 5 are read with the
                            ' year in positions 1-4, the month in 5-6 and the day in 7-8, then
                            ' written as day/month/year strings. Hyphens are not removed, so a
                            ' hyphenated value shifts these positions.
                            DataLcto = Replace(Replace(Ln_Produtos(4), "/", ""), ".", "")
                            Rr_EnderEmprestimo.Fields("DT_LANCAMENTO").Value = Mid(Trim(DataLcto), 7, 2) & "/" & Mid(Trim(DataLcto), 5, 2) & "/" & Mid(Trim(DataLcto), 1, 4)

                            DataContabil = Replace(Replace(Ln_Produtos(5), "/", ""), ".", "")
                            Rr_EnderEmprestimo.Fields("DT_CONTABIL").Value = Mid(Trim(DataContabil), 7, 2) & "/" & Mid(Trim(DataContabil), 5, 2) & "/" & Mid(Trim(DataContabil), 1, 4)


                            ' Repeats the field 8 test made before the duplicate check, so the
                            ' amount lands in the same column that was searched. Inflows take
                            ' their account from field 8 and outflows from field 9.
                            If IsNumeric(Trim(Ln_Produtos(8))) Then
                                Rr_EnderEmprestimo.Fields("VL_ENTRADA").Value = Replace(Trim(Ln_Produtos(6)), ",", ".")
                                Rr_EnderEmprestimo.Fields("CD_CONTA_ENTRADA").Value = Trim(Ln_Produtos(8))
                            Else
                                Rr_EnderEmprestimo.Fields("VL_SAIDA").Value = Replace(Trim(Ln_Produtos(7)), ",", ".")
                                Rr_EnderEmprestimo.Fields("CD_CONTA_SAIDA").Value = Trim(Ln_Produtos(9))
                            End If

                            Rr_EnderEmprestimo.Fields("CD_EMPRESA").Value = txt_Empresa.Text
                            Rr_EnderEmprestimo.Fields("CD_FILIAL").Value = txt_Filial.Text
                            Rr_EnderEmprestimo.Fields("CD_USUARIO").Value = Codigo_Usuario
                            Rr_EnderEmprestimo.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            Rr_EnderEmprestimo.Fields("DS_OBS").Value = Trim(Ln_Produtos(11))
                            Rr_EnderEmprestimo.Fields("NR_DOCUMENTO").Value = Trim(Ln_Produtos(10))
                            Rr_EnderEmprestimo.Fields("DT_CADASTRO").Value = Dt_Atual
                            Rr_EnderEmprestimo.Fields("DT_ATUALIZACAO").Value = Dt_Atual
                            ' Every new entry gets integration status 1. An empty especie box is
                            ' stored as an empty string, while an empty accounting-table box
                            ' becomes NULL.
                            Rr_EnderEmprestimo.Fields("CD_STATUS_INTEGRACAO_MIVORIO").Value = 1
                            Rr_EnderEmprestimo.Fields("DS_ESPECIE").Value = If(String.IsNullOrEmpty(txtEspecie.Text), "", txtEspecie.Text)
                            Rr_EnderEmprestimo.Fields("CD_TABELA_CONTABIL").Value = If(Not String.IsNullOrEmpty(txt_TabelaContabil.Text), txt_TabelaContabil.Text, DBNull.Value)
                            Rr_EnderEmprestimo.Update()

                            ' The new row's CD_LANCAMENTO is read back from the recordset after
                            ' Update and handed to Contabilizar. If that call throws, the import
                            ' ends with this entry already saved.
                            Contabilizar(Rr_EnderEmprestimo.Fields("CD_LANCAMENTO").Value)
                        End If

                    Case "E"

                End Select

                ProgressBar.Value += 1 'Atualiza Barra de Progresso
            Next

            TreeView.Nodes.Add($"Tempo decorrido: {ObterTempoDecorridoDescritivo(Dt_Emissao)}")
            Node_Filial = TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            Call Loading_Fim()

            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", vbInformation + vbOKOnly, My.Application.Info.Title)
            st_Status.Text = "Pronto."
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' The reported message includes the current method name. Loading_Fim is called here
            ' because the success path that calls it was skipped.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Call Loading_Fim()

        Finally
            ' State 1 is adStateOpen, and closing here covers both success and failure.
            If Rr.State = 1 Then Rr.Close()
            If Rr_EnderEmprestimo.State = 1 Then Rr_EnderEmprestimo.Close()
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Resolves BancoContexto from the Ninject kernel, then takes the first system configuration
    ''' and the daily entry whose Codigo matches. Accounting runs only when that configuration's
    ''' Contabilizar flag is set.
    ''' </summary>
    Private Sub Contabilizar(codigoLancamento As Integer)
        Dim configuracoesPadraoSistema As ConfiguracoesPadraoSistema
        Dim contaCorrenteLancamentoDiario As ContaCorrenteLancamentoDiario
        Dim bancoDados = Ioc.Kernel.Get(Of BancoContexto)

        configuracoesPadraoSistema = bancoDados.BuscarTodosRegistros(Of ConfiguracoesPadraoSistema).First
        contaCorrenteLancamentoDiario = bancoDados.BuscarTodosRegistros(Of ContaCorrenteLancamentoDiario).First(Function(x) x.Codigo = codigoLancamento)

        If configuracoesPadraoSistema Is Nothing OrElse contaCorrenteLancamentoDiario Is Nothing Then
            Throw New Exception("Configuração padrão do sistema ou lançamento diário não encontrado!")
        End If

        If configuracoesPadraoSistema.Contabilizar Then
            Dim origem As OrigemContabilizacao

            ' A positive ValorSaida selects the outflow origin. Any other value, including zero,
            ' selects the inflow origin.
            If contaCorrenteLancamentoDiario.ValorSaida > 0 Then
                origem = OrigemContabilizacao.ContaCorrenteLancamentoDiarioSaida
            Else
                origem = OrigemContabilizacao.ContaCorrenteLancamentoDiarioEntrada
            End If

            ' Accounting receives the same CnBanco connection the import writes through, together
            ' with the chosen origin and the entry's code.
            Dim cont As New jalneMex.Contabilizacao.Contabilizacao(CnBanco, origem, contaCorrenteLancamentoDiario.Codigo)
            cont.ProcessarLancamento()
        End If
    End Sub

    ''' <summary>
    ''' Looks up a material first by CD_IDENTIFICACAO and then, if that gives no numeric code, by
    ''' trimmed CD_MATERIAL. The three ByRef arguments start empty, so a miss leaves them empty, and
    ''' the function itself returns no value.
    ''' </summary>
    Private Function Retorna_Dados_Produto(Ds_Identificacao As String, ByRef Cd_Material As String, ByRef Ds_Material As String, ByRef Ds_Unidade As String)

        Dim Sql As String = ""
        Dim Rr As ADODB.Recordset = New ADODB.Recordset

        Rr.ActiveConnection = CnBanco
        Rr.CursorLocation = CursorLocationEnum.adUseClient

        Cd_Material = String.Empty
        Ds_Material = String.Empty
        Ds_Unidade = String.Empty

        With Rr

            'Pesquisa Primeiramente pelo Código do Produto.
            st_Status.Text = "Aguarde... Pesquisando Dados do Produto " & Ds_Identificacao
            System.Windows.Forms.Application.DoEvents()

            If .State = 1 Then .Close()
            Sql = "SELECT * FROM DBO.TBL_MATERIAIS WHERE CD_IDENTIFICACAO = '" & Replace(Trim(Ds_Identificacao), "'", "''") & "'"
            .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Sql = String.Empty

            ' When several rows match, only the first row's values are used.
            If Rr.RecordCount > 0 Then
                Cd_Material = Rr.Fields("CD_MATERIAL").Value
                Ds_Material = Rr.Fields("DS_MATERIAL").Value
                ' The unit abbreviation comes from TBL_MATERIAIS_UNIDADE, using the material's
                ' CD_UNIDADE.
                Ds_Unidade = Busca_Campo_Tabela(Me.Name, "DS_ABREVIATURA", "TBL_MATERIAIS_UNIDADE", "CD_UNIDADE=" & Rr.Fields("CD_UNIDADE").Value, "")
            End If

            ' The fallback search runs when the first search found nothing or returned a
            ' non-numeric code.
            If Not IsNumeric(Cd_Material) Then
                If .State = 1 Then .Close()
                ' RTRIM on the column lets a stored code padded with trailing spaces match the
                ' trimmed identification.
                Sql = "SELECT * FROM DBO.TBL_MATERIAIS WHERE RTRIM(CD_MATERIAL) = '" & Replace(Trim(Ds_Identificacao), "'", "''") & "'"
                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Sql = String.Empty

                If Rr.RecordCount > 0 Then
                    Cd_Material = Rr.Fields("CD_MATERIAL").Value
                    Ds_Material = Rr.Fields("DS_MATERIAL").Value
                    Ds_Unidade = Busca_Campo_Tabela(Me.Name, "DS_ABREVIATURA", "TBL_MATERIAIS_UNIDADE", "CD_UNIDADE=" & Rr.Fields("CD_UNIDADE").Value, "")
                End If
            End If

        End With

    End Function

End Class
