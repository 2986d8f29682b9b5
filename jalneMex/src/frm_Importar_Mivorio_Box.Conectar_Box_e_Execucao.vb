' Imports legacy data from a second SQL Server database into this system, driven by the current
' branch (Codigo_Filial). On load, the form reads the branch's accounting-office entity and the
' CNPJs of office and branch from local tables. It then looks the pair up in
' TBL_EMPRESAS_ESCRITORIOS through CnBanco_Licenca_Mivorio_Box to set Database_Mivorio_Box.
' Conectar_Box uses that catalog name to open CnBanco_Box and checks that Cod_Usuario_PE is an
' active user there, so Database_Mivorio_Box must be set first. The Executar click runs every Get_
' routine to fill shared lists from CnBanco_Box through the shared TbPesquisa_Dados recordset,
' then the matching Gravar_ routines.
Imports ADODB
Imports jalneMex.Funcoes
Imports jalneMex.Procedures
Imports jalneMex.Variaveis

Partial Public Class frm_Importar_Mivorio_Box
    Inherits Form


    ''' <summary>
    ''' Returns True only when Cod_Usuario_PE is numeric, CnBanco_Box opens on the catalog in
    ''' Database_Mivorio_Box, and SEL_USUARIOS has at least one active, non-deleted row for that
    ''' user. A non-numeric code, no matching row or any exception gives False, and exceptions go to
    ''' Trata_Erros instead of the caller.
    ''' </summary>
    Private Function Conectar_Box() As Boolean
        Dim Conectou As Boolean = False
        Try

            If IsNumeric(Cod_Usuario_PE) Then

                Dim Data_Source As String = ""
                Dim Cript As New Cryptografia

                Data_Source = "Provider=SQLOLEDB.1;Password=<password>;Persist Security Info = True; User ID=sa;Initial Catalog=" & Database_Mivorio_Box & "; Data Source =db-server.example,399"

                st_Status.Text = "Aguarde... Conectando PE."
                ' Lets the status label repaint before Open blocks the UI thread for up to the
                ' 120-second timeout.
                Application.DoEvents()

                With CnBanco_Box
                    ' An open ADO connection will not accept a new ConnectionString, so a second
                    ' call closes it before reconfiguring, which lets the catalog change between
                    ' calls.
                    If .State = ConnectionState.Open Then .Close()
                    .ConnectionTimeout = 120
                    .CommandTimeout = 120
                    ' With a client-side cursor, recordsets opened on this connection report a
                    ' real RecordCount, which the row checks here and in the Get_ routines depend
                    ' on.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    .ConnectionString = Data_Source
                    .Open()
                    Data_Source = String.Empty
                End With

                st_Status.Text = "Aguarde... Verificando Usuário Pequenas Empresas."
                Application.DoEvents()

                Dim SQL As String = String.Empty
                Dim Tabela As New ADODB.Recordset
                With Tabela
                    .ActiveConnection = CnBanco_Box
                    .CursorLocation = CursorLocationEnum.adUseClient
                    If .State = ConnectionState.Open Then .Close()

                    ' The IsNumeric check above keeps the concatenated user code numeric text.
                    SQL = "SELECT * FROM DBO.SEL_USUARIOS WHERE X_REGISTRO_EXCLUIDO = 0 AND X_ATIVO = 1 AND CD_CODIGO_USUARIO_MIVORIO = " & Cod_Usuario_PE
                    .Open(SQL, CursorType:=CursorTypeEnum.adOpenDynamic, LockType:=LockTypeEnum.adLockOptimistic)
                    SQL = String.Empty

                    ' Zero rows means the user is missing, inactive or deleted, so the warning is
                    ' shown and Conectou stays False.
                    If .RecordCount <= 0 Then
                        MsgBox("LOGIN NÃO LOCALIZADO PARA O CLIENTE!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Else
                        Conectou = True
                    End If

                    .Close()

                End With
            End If

        Catch ex As Exception
            ' Every handler in this form reports errors the same way: the exception message plus
            ' the name of the failing method, tagged with the form name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

        Conectar_Box = Conectou

    End Function

    ''' <summary>
    ''' Assigns the shared menu image list to the bar and picks button images by index from it, so
    ''' an image list shorter than the largest index used raises an error that is only reported.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = Variaveis.img_Menus
            btn_Ajuda.Image = Variaveis.img_Menus.Images(7)
            btn_Executar.Image = Variaveis.img_Menus.Images(20)
            btn_Sair.Image = Variaveis.img_Menus.Images(9)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub frm_Importar_Mivorio_Box_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Closes the form only when the pressed key equals Cd_Sair and Shift is not held, so
            ' Shift plus that key leaves the form open.
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub frm_Importar_Mivorio_Box_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form is handed to Enter_Tab together with the form.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Sets Database_Mivorio_Box for later use by Conectar_Box. If the branch has no numeric
    ''' accounting-office entity, it warns and closes the form before any remote query runs.
    ''' </summary>
    Private Sub frm_Importar_Mivorio_Box_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim Cnpj_Empresa_Mivorio As String
            Dim Cnpj_Escritorio_Mivorio As String

            Call Carrega_Imagens()

            Dim Cd_Entidade_Escritorio As Long = 0

            Call Carrega_Configuracoes_Formulario(Me)

            ' The same lookup runs twice: once to test that the value is numeric and once to read
            ' it into the Long.
            If Not IsNumeric(Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE_ESCRITORIO_CTB", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial)) Then
                MsgBox("Atenção! Escritório de Contábilidade não configurado no cadastro da filial corrente.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Me.Close()
                Exit Sub
            Else
                Cd_Entidade_Escritorio = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE_ESCRITORIO_CTB", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial)
                Cnpj_Escritorio_Mivorio = Busca_Campo_Tabela(Me.Name, "NR_CPFCNPJ", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cd_Entidade_Escritorio)
                ' These CNPJs keep their stored punctuation and are matched as-is against the
                ' remote table, unlike the stripped CNPJ built in the Executar click.
                Cnpj_Empresa_Mivorio = Busca_Campo_Tabela(Me.Name, "NR_CPFCNPJ", "SEL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial)
            End If

            Call Conectar_Licenca_Mivorio_Box()

            st_Status.Text = "Aguarde... Verificando Licença."
            Application.DoEvents()

            Dim SQL As String = String.Empty
            Dim Tabela As New ADODB.Recordset
            With Tabela
                .ActiveConnection = CnBanco_Licenca_Mivorio_Box
                .CursorLocation = CursorLocationEnum.adUseClient
                If .State = ConnectionState.Open Then .Close()

                ' Single quotes in each CNPJ are doubled so the value stays inside its SQL string
                ' literal, and a row must match both the company and the office CNPJ.
                SQL = "SELECT * FROM DBO.TBL_EMPRESAS_ESCRITORIOS WHERE NR_CPFCNPJ_EMPRESA = '" & Replace(Cnpj_Empresa_Mivorio, "'", "''") & "' AND NR_CPFCNPJ_ESCRITORIO  = '" & Replace(Cnpj_Escritorio_Mivorio, "'", "''") & "'"
                .Open(SQL, CursorType:=CursorTypeEnum.adOpenDynamic, LockType:=LockTypeEnum.adLockOptimistic)
                SQL = String.Empty

                ' Only the first matching row's DS_DATABASE is used. If no row matches,
                ' Database_Mivorio_Box keeps its previous value.
                If .RecordCount > 0 Then
                    Database_Mivorio_Box = .Fields("DS_DATABASE").Value
                    Application.DoEvents()
                Else
                    ' Only warns; the form stays open, so a later run uses whatever catalog name
                    ' Database_Mivorio_Box already held.
                    MsgBox("NENHUM ESCRITÓRIO LOCALIZADO PARA INTEGRAÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If

                .Close()

            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Each early exit calls Loading_Fim so the loading state started by Loading_Inicia is always
    ''' ended, whether the license check fails or the user declines.
    ''' </summary>
    Private Sub btn_Executar_Click_1(sender As Object, e As EventArgs) Handles btn_Executar.Click
        TreeView.Nodes.Clear()
        Call Loading_Inicia()

        If Not Conectar_Licenca_Mivorio_Box() Then
            Call Loading_Fim()
            Exit Sub
        End If

        st_Status.Text = "Aguarde... Buscando CNPJ Filial - QE."
        Application.DoEvents()

        Dim Cnpj_QE As String, Cnpj_QE_SQL As String
        Dim Cnpj_PE As String

        ' Reads the branch CNPJ and strips ".", "/" and "-", so "11.222.333/0001-44" becomes
        ' "11222333000144".
        Cnpj_QE = Funcoes.Busca_Campo_Tabela(Me.Name, "NR_CPFCNPJ", "SEL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Variaveis.Codigo_Filial, "")

        Cnpj_QE = Replace(Cnpj_QE, ".", "")
        Cnpj_QE = Replace(Cnpj_QE, "/", "")
        Cnpj_QE = Replace(Cnpj_QE, "-", "")

        If Trim(Cnpj_QE) <> Trim(Cnpj_QE) Then
            MsgBox("CNPJ DA FILIAL MIVORIO PEQUENAS EMPRESAS NÃO CONFERE COM O CNPJ MIVORIO EMPRESARIAL!" & vbNewLine &
                   vbNewLine & "CNPJ MIVORIO PEQUENAS EMPRESAS: " & Cnpj_QE & vbNewLine &
                   "CNPJ MIVORIO EMPRESARIAL: " & Cnpj_QE, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Loading_Fim()
            Exit Sub
        End If

        ' DefaultButton2 makes No the default, so pressing Enter cancels the import.
        If MsgBox("CONFIRMA IMPORTAR DADOS MIVORIO PEQUENAS EMPRESAS? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
            Call Loading_Fim()
            Exit Sub
        End If

        ' Every Get_ call runs before any Gravar_ call. Get_Usuarios, Get_Carteiras and
        ' Get_Forma_Pagamento catch their own errors, so a failed read leaves its list partial or
        ' empty and the sequence continues.
        Call Get_Usuarios()
        Call Get_Carteiras()
        Call Get_Forma_Pagamento()
        Call Get_Forma_Pagamento_Intervalos()
        Call Get_Entidades()
        Call Get_CFOP()
        Call Get_Naturezas()
        Call Get_SitTributaria()
        Call Get_SitTributaria_IPI()
        Call Get_SitTributaria_ISS()
        Call Get_SitTributaria_PIS_COFINS()
        Call Get_Materiais_Generos()
        Call Get_Materiais_Grupo()
        Call Get_Materiais_Marca()
        Call Get_Materiais_Classificacao()
        Call Get_Materiais_SubGrupo()
        Call Get_Materiais_Tipo_Item()
        Call Get_Materiais_Unidades()
        Call Get_Materiais()
        Call Get_Serie_NF()
        Call Get_Veiculos()
        Call Get_Notas_Emitidas()
        Call Get_Notas_Emitidas_Itens()
        Call Get_Notas_Emitidas_Servicos()
        Call Get_Notas_Emitidas_Parcelas()
        Call Get_Notas_Compras()
        Call Get_Notas_Compras_Itens()
        Call Get_Notas_Compras_Parcelas()
        Call Get_Conhecimento_Transporte()
        Call Get_Conhecimento_Transporte_Parcelas()
        Call Get_Conhecimento_Transporte_Outros_Doc()
        Call Get_Conhecimento_Transporte_Notas_Fiscais()
        Call Get_Conhecimento_Transporte_Componentes_Valor()
        Call Get_Conhecimento_Transporte_Carga_Qtd()
        Call Get_Conhecimento_Transporte_Frete_Complementar()
        Call Get_Conhecimento_Transporte_Frete_Complementar_Valores()

        ' The Gravar_ calls follow the same order as the Get_ calls, with headers such as
        ' Notas_Emitidas ahead of their Itens, Servicos and Parcelas.
        Call Gravar_Usuarios()
        Call Gravar_Carteiras()
        Call Gravar_Forma_Pagamento()
        Call Gravar_Forma_Pagamento_Intervalos()
        Call Gravar_Entidades()
        Call Gravar_CFOP()
        Call Gravar_Naturezas()
        Call Gravar_SitTributaria()
        Call Gravar_SitTributaria_IPI()
        Call Gravar_SitTributaria_ISS()
        Call Gravar_SitTributaria_PIS_COFINS()
        Call Gravar_Materiais_Genero()
        Call Gravar_Materiais_Grupo()
        Call Gravar_Materiais_Marca()
        Call Gravar_Materiais_Classificacao()
        Call Gravar_Materiais_SubGrupo()
        Call Gravar_Materiais_Tipo_Item()
        Call Gravar_Materiais_Unidade()
        Call Gravar_Materiais()
        Call Gravar_Serie_NF()
        Call Gravar_Veiculos()
        Call Gravar_Notas_Emitidas()
        Call Gravar_Notas_Emitidas_Itens()
        Call Gravar_Notas_Emitidas_Servicos()
        Call Gravar_Notas_Emitidas_Parcelas()
        Call Gravar_Notas_Compras()
        Call Gravar_Notas_Compras_Itens()
        Call Gravar_Notas_Compras_Parcelas()
        Call Gravar_Conhecimento_Transporte()
        Call Gravar_Conhecimento_Transporte_Parcelas()
        Call Gravar_Conhecimento_Transporte_Outros_Doc()
        Call Gravar_Conhecimento_Transporte_Notas_Fiscais()
        Call Gravar_Conhecimento_Transporte_Componentes_Valor()
        Call Gravar_Conhecimento_Transporte_Carga_Qtd()
        Call Gravar_Conhecimento_Transporte_Carga_Frete_Complementar()
        Call Gravar_Conhecimento_Transporte_Carga_Frete_Complementar_Valores()

        Call Loading_Fim()

    End Sub

    ''' <summary>
    ''' Builds the SELECT used for writing to a table, optionally preceded by SET IDENTITY_INSERT so
    ''' explicit identity values can be inserted. For example, ("TBL_X", "CD = 1", True) gives "SET
    ''' IDENTITY_INSERT DBO.TBL_X ON", a newline, then "SELECT * FROM DBO.TBL_X WHERE CD = 1" and a
    ''' newline. A blank or whitespace-only filter adds no WHERE clause.
    ''' </summary>
    Private Function Montar_SQL_Gravar(Tabela As String, Filtro As String, X_Desabilitar_Identity As Boolean) As String
        Dim SQL As String = ""

        Try
            If X_Desabilitar_Identity = True Then
                SQL = "SET IDENTITY_INSERT DBO." & Tabela & " ON " & vbNewLine
            End If
            SQL = SQL & "SELECT * FROM DBO." & Tabela
            If Trim(Filtro) <> "" Then
                SQL = SQL & " WHERE " & Filtro & vbNewLine
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

        ' On an exception, the text built so far is returned, which may be empty.
        Montar_SQL_Gravar = SQL

    End Function

#Region "Importação de Usuários"
    ''' <summary>
    ''' Rebuilds Lista_Usuarios from TBL_USUARIOS in CnBanco_Box. The list is replaced on every
    ''' call, so a second run does not accumulate rows.
    ''' </summary>
    Private Sub Get_Usuarios()

        Try
            Dim Usuario As New Usuarios_QE

            Lista_Usuarios = New List(Of Usuarios_QE)
            ' TbPesquisa_Dados is a shared field that every Get_ routine reassigns and sets to
            ' Nothing afterward. The catch block relies on that when it tests IsNot Nothing.
            TbPesquisa_Dados = New ADODB.Recordset

            st_Status.Text = "Aguarde... Carregando Usuários - PE."
            Application.DoEvents()

            Dim SQL As String = ""
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Only active, non-deleted users with a positive code are read, so code 0 and
                ' negative codes are skipped.
                SQL = "SELECT * FROM DBO.TBL_USUARIOS WHERE X_REGISTRO_EXCLUIDO = 0 AND X_ATIVO = 1 AND CD_CODIGO_USUARIO > 0"
                .Open(SQL, CursorType:=CursorTypeEnum.adOpenDynamic, LockType:=LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    While .EOF = False

                        Usuario.CD_CODUSUARIO = .Fields("CD_CODIGO_USUARIO").Value
                        Usuario.DS_LOGIN = Split(.Fields("DS_LOGIN").Value, "@")(0)
                        Usuario.DS_USUARIO = .Fields("DS_LOGIN").Value
                        Usuario.DS_SENHA = .Fields("DS_SENHA").Value

                        Lista_Usuarios.Add(Usuario)
                        ' The list stores references, so a fresh object is created after each Add;
                        ' otherwise every entry would point at the same, last-read row.
                        Usuario = New Usuarios_QE

                        .MoveNext()

                    End While
                End If

                .Close()

            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            ' State 1 is adStateOpen. The recordset is closed only if the failure left it open,
            ' and rows added before the failure stay in the list.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

#End Region

#Region "Importação de Carteiras"
    ''' <summary>
    ''' Rebuilds Lista_Carteiras from every row of TBL_FINANCEIRO_CARTEIRA, with no filter on
    ''' deleted or inactive rows.
    ''' </summary>
    Private Sub Get_Carteiras()

        Try
            Dim Carteira As New Carteiras_QE
            Lista_Carteiras = New List(Of Carteiras_QE)

            TbPesquisa_Dados = New ADODB.Recordset

            st_Status.Text = "Aguarde... Carregando Carteiras - PE."
            Application.DoEvents()

            Dim SQL As String = ""
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient

                SQL = "SELECT * FROM DBO.TBL_FINANCEIRO_CARTEIRA"
                .Open(SQL, CursorType:=CursorTypeEnum.adOpenDynamic, LockType:=LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    While .EOF = False
                        ' The two user fields are not read from the source and are set to 0 on
                        ' every row.
                        Carteira.CD_USUARIO = 0
                        Carteira.CD_USUARIOAT = 0

                        Carteira.CD_CARTEIRA = .Fields("CD_CARTEIRA").Value
                        Carteira.DS_CARTEIRA = .Fields("DS_CARTEIRA").Value
                        Carteira.DS_ABREVIACAO = .Fields("DS_ABREVIACAO").Value
                        Carteira.VL_MINIMO_PEDIDOS = .Fields("VL_MINIMO_PEDIDOS").Value
                        Carteira.X_REMESSA_BOLETOS = .Fields("X_REMESSA_BOLETOS").Value
                        Carteira.X_SOMENTE_VENDA = .Fields("X_SOMENTE_VENDA").Value
                        Carteira.X_SOMENTE_COMPRA = .Fields("X_SOMENTE_COMPRA").Value
                        Carteira.X_IMPRIME_BOLETO = .Fields("X_IMPRIME_BOLETO").Value
                        Carteira.X_DUPLICATA = .Fields("X_DUPLICATA").Value

                        Lista_Carteiras.Add(Carteira)
                        Carteira = New Carteiras_QE

                        .MoveNext()

                    End While
                End If

                .Close()

            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

#End Region

#Region "Importação Forma Pagamento"

    ''' <summary>
    ''' Rebuilds Lista_Forma_Pagamento from every row of TBL_FINANCEIRO_FORMAS_PAGAMENTO. Required
    ''' columns are copied directly, and optional ones only when present.
    ''' </summary>
    Private Sub Get_Forma_Pagamento()

        Try
            Dim Forma_Pagamento As New Forma_Pagamento_QE()

            Lista_Forma_Pagamento = New List(Of Forma_Pagamento_QE)
            TbPesquisa_Dados = New ADODB.Recordset

            st_Status.Text = "Aguarde... Carregando Forma Pagamento - PE."
            Application.DoEvents()

            Dim SQL As String = ""
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient

                SQL = "SELECT * FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO"
                .Open(SQL, CursorType:=CursorTypeEnum.adOpenDynamic, LockType:=LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    While .EOF = False
                        Forma_Pagamento.CD_FORMA_PAGAMENTO = .Fields("CD_FORMA_PAGAMENTO").Value
                        Forma_Pagamento.DS_FORMA_PAGAMENTO = .Fields("DS_FORMA_PAGAMENTO").Value
                        Forma_Pagamento.DS_ABREVIACAO = .Fields("DS_ABREVIACAO").Value
                        Forma_Pagamento.CD_TIPO_PAGAMENTO = .Fields("CD_TIPO_PAGAMENTO").Value
                        Forma_Pagamento.X_DESCONTA_RETENCAO_PARCELAS = .Fields("X_DESCONTA_RETENCAO_PARCELAS").Value
                        Forma_Pagamento.X_PDV = .Fields("X_PDV").Value
                        Forma_Pagamento.X_PDV_CONSULTA_CHEQUE = .Fields("X_PDV_CONSULTA_CHEQUE").Value
                        Forma_Pagamento.X_TEF = .Fields("X_TEF").Value
                        Forma_Pagamento.X_COPIA_CUPOM = .Fields("X_COPIA_CUPOM").Value
                        Forma_Pagamento.X_ABRE_GAVETA_PDV = .Fields("X_ABRE_GAVETA_PDV").Value
                        ' X_CARNE is filled from the column X_GERA_CARNE_PDV, whose name differs
                        ' from the property.
                        Forma_Pagamento.X_CARNE = .Fields("X_GERA_CARNE_PDV").Value

                        ' A NULL or non-numeric entity or wallet code is skipped, leaving the
                        ' property at the default of the new object, since IsNumeric returns False
                        ' for DBNull.
                        If IsNumeric(.Fields("CD_ENTIDADE_TEF").Value) Then
                            Forma_Pagamento.CD_ENTIDADE_TEF = .Fields("CD_ENTIDADE_TEF").Value
                        End If

                        If IsNumeric(.Fields("CD_CARTEIRA_PDV").Value) Then
                            Forma_Pagamento.CD_CARTEIRA_PDV = .Fields("CD_CARTEIRA_PDV").Value
                        End If

                        ' A NULL ECF description likewise leaves the property at its default.
                        If Not IsDBNull(.Fields("DS_FORMA_PAGAMENTO_ECF").Value) Then
                            Forma_Pagamento.DS_FORMA_PAGAMENTO_ECF = .Fields("DS_FORMA_PAGAMENTO_ECF").Value
                        End If


                        Lista_Forma_Pagamento.Add(Forma_Pagamento)
                        ' A fresh object per row keeps each list entry independent, as in
                        ' Get_Usuarios.
                        Forma_Pagamento = New Forma_Pagamento_QE

                        .MoveNext()

                    End While
                End If

                .Close()

            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

#End Region

End Class
