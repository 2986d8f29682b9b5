' Loads lookup data into DataSets and resolves report paths and tax grade rows for the
' fiscal-coupon import and tax screens. The five loaders share one pattern. Each sets a status
' text and passes a SELECT, the DataSet and a table name to Set_Data_Pesquisa. On failure, each
' appends an error block to the TreeView of frm_Importar_Arquivo_MFD_PDV_Cotepe. The three
' filtered loaders also test a SqlConnection before querying, and on failure they move the file
' named in that form's NomeArquivos into an ArquivosInvalidos folder. Get_Grade_Tributaria first
' reads the product's grade, then the entity's classification and UF, and builds the final grade
' query from those results.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports QAssinador
Imports nMivorio.Tools

Partial Module Funcoes

    ''' <summary>
    ''' Filtro is appended after WHERE as raw SQL text, so it must be a complete condition such as
    ''' "CD_PDV = 3". An empty filter leaves the statement ending in "WHERE ", which is not a valid
    ''' query.
    ''' </summary>
    Function Get_PDV_Item(Filtro As String) As DataSet
        Dim Ds As New DataSet

        ' The test connection is opened and closed outside the Try. An unreachable server or a
        ' rejected login therefore throws to the caller instead of being written to the TreeView,
        ' and no file is moved. The connection is not reused for the query itself.
        Dim CnTeste As New SqlConnection("Data Source=" & Ds_Server_Name &
                                         ";Initial Catalog=" & Variaveis.CnBanco.DefaultDatabase &
                                         ";User ID=" & User_DB &
                                         ";Password=" & Senha_DB & "")
        CnTeste.Open()
        CnTeste.Close()



        Try
            'Carrega Filtro DataSet
            st_Status.Text = "Aguarde... Carregando Itens Cupom Fiscal."
            ' DoEvents lets the status label repaint before the query blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Call Set_Data_Pesquisa("SELECT CD_PDV, CD_ITEM, CD_IMPRESSORA, NR_CUPOM_FISCAL FROM DBO.SEL_PDV_ITENS WHERE " & Filtro, Ds, "SEL_PDV_ITENS", 0)

            Dim Ds_Tecla As String = String.Empty


            st_Status.Text = "Pronto."
            Return Ds
        Catch Ex As Exception
            ' Each Nodes.Add returns the node it created. That node is then selected so the tree
            ' scrolls to it, giving a block of blank line, message, method name and blank line.
            Dim myNodes As TreeNode = New TreeNode()

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Falha Carregar Itens do Cupom: " & Ex.Message)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            ' Any load failure here marks the import file that is currently being processed as
            ' invalid by moving it aside.
            Copia_Arquivo_Invalido(frm_Importar_Arquivo_MFD_PDV_Cotepe.NomeArquivos)

            ' The DataSet may be empty or partly filled. Apart from the tree entries, callers
            ' cannot tell a failure from an empty result.
            Return Ds
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as Get_PDV_Item, reading order headers from SEL_PEDIDOS. The same connection
    ''' test happens before the Try, and a failure moves the import file.
    ''' </summary>
    Function Get_Pedido(Filtro As String) As DataSet
        Dim Ds As New DataSet

        Dim CnTeste As New SqlConnection("Data Source=" & Ds_Server_Name &
                                         ";Initial Catalog=" & Variaveis.CnBanco.DefaultDatabase &
                                         ";User ID=" & User_DB &
                                         ";Password=" & Senha_DB & "")
        CnTeste.Open()
        CnTeste.Close()

        Try
            'Carrega Filtro DataSet
            st_Status.Text = "Aguarde... Carregando Pedido."
            System.Windows.Forms.Application.DoEvents()

            Call Set_Data_Pesquisa("SELECT CD_INTEGRACAO, CD_PEDIDO, VL_DESCONTO, DT_EMISSAO FROM DBO.SEL_PEDIDOS WHERE " & Filtro, Ds, "SEL_PEDIDOS", 0)

            Dim Ds_Tecla As String = String.Empty


            st_Status.Text = "Pronto."
            Return Ds
        Catch Ex As Exception
            Dim myNodes As TreeNode = New TreeNode()

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Falha Carregar Pedido: " & Ex.Message)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            Call Copia_Arquivo_Invalido(frm_Importar_Arquivo_MFD_PDV_Cotepe.NomeArquivos)

            Return Ds
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as Get_PDV_Item, reading order lines (CD_PEDIDO, CD_ITEM) from
    ''' SEL_PEDIDOS_ITENS.
    ''' </summary>
    Function Get_Pedido_Item(Filtro As String) As DataSet
        Dim Ds As New DataSet

        Dim CnTeste As New SqlConnection("Data Source=" & Ds_Server_Name &
                                         ";Initial Catalog=" & Variaveis.CnBanco.DefaultDatabase &
                                         ";User ID=" & User_DB &
                                         ";Password=" & Senha_DB & "")
        CnTeste.Open()
        CnTeste.Close()

        Try
            'Carrega Filtro DataSet
            st_Status.Text = "Aguarde... Carregando Itens Pedido."
            System.Windows.Forms.Application.DoEvents()

            Call Set_Data_Pesquisa("SELECT CD_PEDIDO, CD_ITEM FROM DBO.SEL_PEDIDOS_ITENS WHERE " & Filtro, Ds, "SEL_PEDIDOS_ITENS", 0)

            Dim Ds_Tecla As String = String.Empty


            st_Status.Text = "Pronto."
            Return Ds
        Catch Ex As Exception

            Dim myNodes As TreeNode = New TreeNode()

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Falha Carregar Itens do Pedido: " & Ex.Message)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            Call Copia_Arquivo_Invalido(frm_Importar_Arquivo_MFD_PDV_Cotepe.NomeArquivos)

            Return Ds
        End Try
    End Function

    ''' <summary>
    ''' Moves the file; it does not leave a copy behind. For example, C:\Imp\a.txt ends up as
    ''' C:\Imp\ArquivosInvalidos\a.txt. Every error is swallowed, so the caller never learns whether
    ''' the move happened.
    ''' </summary>
    Sub Copia_Arquivo_Invalido(CaminhoArquivo As String)
        Try
            Dim NomeArquivo As String = Path.GetFileName(CaminhoArquivo)
            Dim CaminhoDiretorio As String = Path.GetDirectoryName(CaminhoArquivo)

            ' The folder is created first because File.Move does not create missing target
            ' directories.
            If (Directory.Exists(CaminhoDiretorio & "\ArquivosInvalidos\") = False) Then
                Directory.CreateDirectory(CaminhoDiretorio & "\ArquivosInvalidos\")
            End If

            ' If a file with the same name already exists in ArquivosInvalidos, File.Move throws,
            ' and the empty Catch leaves the original file where it was without any notice.
            File.Move(CaminhoArquivo, CaminhoDiretorio & "\ArquivosInvalidos\" & NomeArquivo)

        Catch Ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Unlike the filtered loaders, this method has no connection test and does not move the import
    ''' file on failure. The descriptions are uppercased in SQL, so comparisons against
    ''' DS_FORMA_PAGAMENTO must use uppercase text.
    ''' </summary>
    Function Get_Forma_Pagamento() As DataSet

        Dim Ds As New DataSet

        Try
            st_Status.Text = "Aguarde... Carregando Formas de Pagamento."
            System.Windows.Forms.Application.DoEvents()

            Call Set_Data_Pesquisa("SELECT CD_FORMA_PAGAMENTO, UPPER(DS_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                   Ds, "TBL_FINANCEIRO_FORMAS_PAGAMENTO", 0)

            Dim Ds_Tecla As String = String.Empty


            st_Status.Text = "Pronto."
            Return Ds
        Catch Ex As Exception
            Dim myNodes As TreeNode = New TreeNode()

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Falha Carregar Forma de Pagamento: " & Ex.Message)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            Return Ds
        End Try
    End Function

    ''' <summary>
    ''' NR_CPFCNPJ is returned as the output of DBO.LIMPAR_CNPJ_ALFANUMERICO under the original
    ''' column name. Matching code must therefore compare against that function's output form, not
    ''' the raw stored value. On failure, no file is moved.
    ''' </summary>
    Function Get_Entidades() As DataSet

        Dim Ds As New DataSet

        Try
            st_Status.Text = "Aguarde... Carregando Entidades."
            System.Windows.Forms.Application.DoEvents()

            Call Set_Data_Pesquisa("SELECT CD_ENTIDADE, DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) AS NR_CPFCNPJ FROM DBO.TBL_ENTIDADES", Ds, "TBL_ENTIDADES", 0)

            Dim Ds_Tecla As String = String.Empty


            st_Status.Text = "Pronto."
            Return Ds
        Catch Ex As Exception
            Dim myNodes As TreeNode = New TreeNode()

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Falha Carregar Entidades: " & Ex.Message)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            myNodes = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = myNodes

            Return Ds
        End Try
    End Function

    ''' <summary>
    ''' Returns a full report path, or "" when no report applies or none is found. Estilo 0 returns
    ''' "" silently. Style 1 searches rpt\Personalizado and then rpt\Grafico. Style 2 searches
    ''' rpt\Texto and then rpt\Personalizado. Any other value shows a message. Every "" path reached
    ''' through a message also calls Loading_Fim first.
    ''' </summary>
    Function Configura_Relatorio(Estilo As Byte, Relatorio As String) As String

        Try
            Select Case Estilo
                Case 0
                    Return ""
                Case 1  'QUANDO ESTILO PERSONALIZADO - RELATÓRIO INFORMADO DEVER SER PREENCHIDO
                    ' Dir returns the matching file name, or an empty string when nothing matches,
                    ' so Len > 0 means the file was found.
                    If Len(Dir(My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio)) > 0 Then       'SE O RELATÓRIO FOR LOCALIZADO
                        Return My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio
                    Else
                        If Len(Dir(My.Application.Info.DirectoryPath & "\rpt\Grafico\" & Relatorio)) > 0 Then
                            Return My.Application.Info.DirectoryPath & "\rpt\Grafico\" & Relatorio
                        Else
                            MsgBox("Relatório não Localizado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                            Call Loading_Fim()

                            Return ""
                        End If
                    End If
                Case 2      'QUANDO TEXTO
                    If Len(Dir(My.Application.Info.DirectoryPath & "\rpt\Texto\" & Relatorio)) > 0 Then       'SE O RELATÓRIO FOR LOCALIZADO
                        Return My.Application.Info.DirectoryPath & "\rpt\Texto\" & Relatorio
                    Else
                        If Len(Dir(My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio)) > 0 Then
                            Return My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio
                        Else
                            MsgBox("Relatório não Localizado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                            Call Loading_Fim()

                            Return ""
                        End If
                    End If
                Case Else
                    MsgBox("Comando não Identificado." & vbCr & "Entre em Contato com o Administrador do Sistema.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    Call Loading_Fim()

                    Return ""
            End Select
        Catch Ex As Exception
            ' An unexpected error is reported through Trata_Erros and returns "", which is the
            ' same value as a missing report.
            Call Trata_Erros((Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name), "")

            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns DS_UF of the first SEL_ENTIDADES row for the entity, or "" when there is no row or
    ''' an error occurs. Because the parameter is a Long, the concatenated filter is always numeric.
    ''' </summary>
    Function Busca_UF_Entidades(Cd_Entidade As Long) As String
        Try
            Dim Rst As New ADODB.Recordset
            Dim Comando As String = ""


            With Rst
                .ActiveConnection = CnBanco
                ' A client-side cursor is used so that RecordCount holds the true row count that
                ' the result test depends on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Comando = "SELECT DS_UF FROM DBO.SEL_ENTIDADES WHERE (CD_ENTIDADE = " & Cd_Entidade & ")"

                'ABAIXO CARREGA CONFORME PAGINACAO DE FILTRO
                .Open(Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Comando = String.Empty
                'ACIMA CARREGA CONFORME PAGINACAO DE FILTRO

                Busca_UF_Entidades = If(.RecordCount > 0, .Fields("DS_UF").Value, "")
                .Close()
            End With
        Catch Ex As Exception
            Call Trata_Erros((Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name), "")

            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the tax grade rows that match the product's grade, the entity's UF and the
    ''' classification, filtered by the current company and branch. An empty DataSet comes back when
    ''' either code is non-numeric, when the product is missing, when the product has no numeric
    ''' grade code, or when an error occurs.
    ''' </summary>
    Function Get_Grade_Tributaria(Cod_Entidade As String, Cod_Produto As String, Ds_UF_Entidade As String, X_Entrada As Boolean) As DataSet

        Dim Ds As New DataSet

        Try
            Dim Cd_Grade_Tributaria As String = ""

            'BUSCA DADOS ICMS DENTRO DO ESTADO E GRADE TRIBUTARIA NO PRODUTO
            If Not IsNumeric(Cod_Entidade) Then Return Ds
            If Not IsNumeric(Cod_Produto) Then Return Ds

            Dim Rst As New ADODB.Recordset
            Dim Comando As String = ""

            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Comando = "SELECT AL_ICMS_DENTRO_UF, CD_GRADE_TRIBUTARIA, CD_GRADE_TRIBUTARIA_SUBGRUPO FROM DBO.SEL_MATERIAIS WHERE CD_MATERIAL = " & Cod_Produto

                'ABAIXO CARREGA CONFORME PAGINACAO DE FILTRO
                .Open(Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Comando = String.Empty
                'ACIMA CARREGA CONFORME PAGINACAO DE FILTRO
                If .RecordCount > 0 Then
                    Dim Al_Icms_Dentro_UF As String = Convert.ToString(.Fields("AL_ICMS_DENTRO_UF").Value)
                    ' CD_GRADE_TRIBUTARIA takes priority. The subgroup code is used only when the
                    ' main code is not numeric, and the method returns early only when neither
                    ' code is numeric.
                    If Not IsNumeric(.Fields("CD_GRADE_TRIBUTARIA").Value) And Not IsNumeric(.Fields("CD_GRADE_TRIBUTARIA_SUBGRUPO").Value) Then
                        .Close()
                        Return Ds
                    Else
                        If IsNumeric(.Fields("CD_GRADE_TRIBUTARIA").Value) Then
                            Cd_Grade_Tributaria = CStr(.Fields("CD_GRADE_TRIBUTARIA").Value)
                        Else
                            If IsNumeric(.Fields("CD_GRADE_TRIBUTARIA_SUBGRUPO").Value) Then
                                Cd_Grade_Tributaria = CStr(.Fields("CD_GRADE_TRIBUTARIA_SUBGRUPO").Value)
                            End If
                        End If
                    End If
                Else
                    ' A product that is not found closes the recordset and returns the empty
                    ' DataSet before any entity lookup.
                    .Close()
                    Return Ds
                End If
                .Close()
            End With
            Rst = Nothing
            'ACIMA BUSCA DADOS ICMS DENTRO DO ESTADO E GRADE TRIBUTARIA NO PRODUTO

            If Not IsNumeric(Cd_Grade_Tributaria) Then Return Ds

            Dim Rst1 As New ADODB.Recordset
            Dim Cd_Classificacao As String = ""
            ''''''BUSCA CONFORME ENTIDADE PAGÂNDO PADRÃO DE CLASSIFICAÇÃO
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados da Entidade."
            System.Windows.Forms.Application.DoEvents()

            With Rst1
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Comando = "SELECT AL_ICMS_DENTRO, CD_CLASSIFICACAO, CD_CLASSIFICACAO_FORNECEDOR, DS_UF, NR_IE, X_GRADE_TRIBUTARIA AS X_GRADE_TRIBUTARIA_CLASSIFICACAO, X_GRADE_TRIBUTARIA_FORNECEDOR AS X_GRADE_TRIBUTARIA_CLASSIFICACAO_FORNECEDOR FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE = " & Cod_Entidade

                'ABAIXO CARREGA CONFORME PAGINACAO DE FILTRO
                .Open(Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Comando = String.Empty
                'ACIMA CARREGA CONFORME PAGINACAO DE FILTRO

                If .RecordCount > 0 Then
                    Dim X_Ie_Isento As Boolean = If(Convert.ToString(.Fields("NR_IE").Value) = "ISENTO", True, False)
                    Dim Al_Icms_Dentro As String = Convert.ToString(.Fields("AL_ICMS_DENTRO").Value)

                    ' For a sale (X_Entrada False), the customer classification is used. For an
                    ' entry, the supplier classification is used. Each is used only when its
                    ' X_GRADE_TRIBUTARIA flag column is non-Null; the test is for Null, not for
                    ' True. If no entity row exists, Cd_Classificacao stays "".
                    If X_Entrada = False Then   'SE SAIDA
                        If Not IsDBNull(.Fields("X_GRADE_TRIBUTARIA_CLASSIFICACAO").Value) Then
                            If Not IsDBNull(.Fields("CD_CLASSIFICACAO").Value) Then
                                Cd_Classificacao = .Fields("CD_CLASSIFICACAO").Value
                            End If
                        End If
                    Else
                        If Not IsDBNull(.Fields("X_GRADE_TRIBUTARIA_CLASSIFICACAO_FORNECEDOR").Value) Then
                            If Not IsDBNull(.Fields("CD_CLASSIFICACAO_FORNECEDOR").Value) Then
                                Cd_Classificacao = .Fields("CD_CLASSIFICACAO_FORNECEDOR").Value
                            End If
                        End If
                    End If
                End If

                .Close()
            End With
            Rst1 = Nothing
            ''''''FIM BUSCA CONFORME ENTIDADE PAGÂNDO PADRÃO DE CLASSIFICAÇÃO

            If Trim(Ds_UF_Entidade) = "" Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando UF Entidade."
                System.Windows.Forms.Application.DoEvents()

                Ds_UF_Entidade = Busca_UF_Entidades(CLng(Cod_Entidade))
            End If

            If frm_Principal.st_UF.Text <> Ds_UF_Entidade Then
                'SE A UF DA ENTIDADE NO FOR IGUAL A UF DO SISTEMA, VOU PROCURAR PELO PADRAO DE ICMS DENTRO DO ESTADO DA FILIAL DO SISTA, POIS UMA COMPRA OU VENDA FORA DO ESTADO SERA FILIAL X FILIAL

                'SE ALGO FALHAR, RESTA-LHE O ESTADO DE ICMS DA FILIAL DO SISTEMA
                Dim Al_Icms_Entidade As String = Busca_Campo_Tabela("", "AL_ICMS_DENTRO", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "")
            End If

            'BUSCA ALÍQUOTAS ICMS NA GRADER TRIBUTÁRIA
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Grade Tributária."
            System.Windows.Forms.Application.DoEvents()

            ' Codigo_Empresa and Codigo_Filial limit the grade rows to the current company and
            ' branch.
            Dim Filtro As String = "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"

            'BUSCA ALÍQUOTAS ICMS NA GRADER TRIBUTÁRIA
            If Not IsNumeric(Cd_Classificacao) Then
                ' Without a numeric classification, only grade rows whose CD_CLASSIFICACAO is NULL
                ' match. For example, UF "SP", grade 7 and no classification give "... DS_UF =
                ' 'SP' AND CD_GRADE = 7 AND CD_CLASSIFICACAO IS NULL". Single quotes in the UF are
                ' doubled.
                Filtro = Filtro & " AND DS_UF  = '" & Replace(Ds_UF_Entidade, "'", "''") & "' AND CD_GRADE = " & Cd_Grade_Tributaria & " AND CD_CLASSIFICACAO IS NULL"
            Else
                Filtro = Filtro & " AND DS_UF  = '" & Replace(Ds_UF_Entidade, "'", "''") & "' AND CD_GRADE = " & Cd_Grade_Tributaria & " AND CD_CLASSIFICACAO = " & Cd_Classificacao
            End If

            ' The "0" default is applied only after the filter has been built. If it were applied
            ' earlier, the filter would search for classification 0 instead of IS NULL. The
            ' default keeps the literal CD_CLASSIFICACAO_ENTIDADE column numeric.
            If Not IsNumeric(Cd_Classificacao) Then Cd_Classificacao = "0"

            Dim Sql As String = "SELECT CD_GRADE, CD_ESTADO, " & Cd_Classificacao & " AS CD_CLASSIFICACAO_ENTIDADE, DS_UF, CD_CME_SAIDA, DS_CME_SAIDA, CD_CME_ENTRADA, DS_CME_ENTRADA, AL_ICMS, AL_ICMS_SUBST, AL_ICMS_MARGEM_LUCRO, NR_PERCENTUAL_RED_ICMS, NR_PERCENTUAL_RED_ICMSST, NR_MARGEM_SITUACAO_TRIBUTARIA, NR_MARGEM_LUCRO, VL_PAUTA FROM DBO.SEL_GRADE_TRIBUTARIA_ITENS WHERE " & Filtro

            ' Given a connection string, the OleDbDataAdapter creates its own connection, and Fill
            ' opens and closes it. This query therefore does not run on the ADODB CnBanco
            ' connection used above.
            Dim Da As New OleDbDataAdapter(Sql, CnBanco.ConnectionString)
            Da.Fill(Ds, "SEL_GRADE_TRIBUTARIA_ITENS")

            Return Ds
        Catch Ex As Exception
            ' Errors are reported through Trata_Erros, and the DataSet is returned empty or partly
            ' filled.
            Call Trata_Erros((Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name), "")

            Return Ds
        End Try
    End Function

End Module
