' Creates a client's analytic account (X_ATRIBUTO = 1) in a company's chart of accounts, or
' renames the account if it already exists, using that company's chart configuration.
' Gera_Conta_CTB_Clientes first reads the company flag and configuration. It then looks for an
' existing account, and either picks the next free code and inserts a row or, when allowed,
' updates DS_CONTA. Gera_Conta_CTB_Clientes_Todas_Empresas runs the same routine for each company
' in TBL_EMPRESAS. Both work through the shared connection CnBanco and report progress on
' frm_Principal's status bar, calling DoEvents after each update.
Imports System.Text
Imports ADODB
Imports nMivorio.Utils
Imports Microsoft.VisualBasic.FileIO
Imports jalneMex.Procedures
Imports jalneMex.Variaveis
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports QAssinador.Assinador
Partial Public Module Funcoes

#Region "Funçõe Públicas"


    ''' <summary>
    ''' Returns True only when execution reaches the end. Early exits (no configuration, or the code
    ''' range is used up) and any exception caught below leave the Boolean default, False.
    ''' </summary>
    Function Gera_Conta_CTB_Clientes(Cnpj As String, NomeConta As String, X_Conta_Estrangeira As Boolean, Cd_Entidade As String, Cod_Empresa As Int32, Optional numeroRegistroInternacional As String = "") As Boolean

        Try
            Dim Rst_PlanoDeContas_Configuracao As New Recordset
            Dim Padrao_Busca As String
            Dim SQLInsere As New StringBuilder
            Dim Cd_Classificacao As String
            Dim Codigo_Conta_de As Long
            Dim Codigo_Conta_Ate As Long

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração Empresa."
            Application.DoEvents()

            ' This flag selects how domestic clients are matched. When it is True, only the first
            ' ten characters of the CNPJ are compared, so every account sharing that prefix counts
            ' as the same client.
            Dim usaContaCTBMatrizFilial = retornarValorConsulta(Of Boolean)(String.Format("SELECT X_USA_CONTA_CTB_MATRIZ_FILIAL FROM TBL_EMPRESA WHERE CD_EMPRESA = {0}", Cod_Empresa), False, False)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração do Plano de Contas."
            Application.DoEvents()

            With Rst_PlanoDeContas_Configuracao
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Padrao_Busca = String.Format("SELECT * FROM DBO.TBL_CONTABIL_PLANO_CONTAS_CONFIGURACAO WHERE CD_EMPRESA = {0}", Cod_Empresa)
            Abrir_RecordSet(Rst_PlanoDeContas_Configuracao, Padrao_Busca)
            Padrao_Busca = String.Empty

            ' Without a configuration row there is no classification or code range to use, so the
            ' user is told and the function returns False.
            If Rst_PlanoDeContas_Configuracao.RecordCount = 0 Then
                MsgBox("Nenhuma Configuração de Contas Contábeis Encontrada para a Empresa [" & Cod_Empresa & "] .", MsgBoxStyle.Critical, My.Application.Info.Title)
                Rst_PlanoDeContas_Configuracao.Close()
                Rst_PlanoDeContas_Configuracao = Nothing
                Exit Function
            End If

            ' The classification is wrapped in quotes and has its quotes doubled here, because the
            ' INSERT below places it in the SQL without adding quotes of its own.
            If X_Conta_Estrangeira = False Then
                Cd_Classificacao = "'" & Replace(Rst_PlanoDeContas_Configuracao.Fields("DS_CLASSIFICACAO_CLIENTE").Value & "", "'", "''") & "'"
            Else
                Cd_Classificacao = "'" & Replace(Rst_PlanoDeContas_Configuracao.Fields("DS_CLASSIFICACAO_EXTERIOR").Value & "", "'", "''") & "'"
            End If

            ' The range is read only when the initial code is numeric. Otherwise both bounds stay
            ' 0, and the code-picking step below falls back to the company-wide highest code.
            If IsNumeric(Rst_PlanoDeContas_Configuracao.Fields("CD_CONTA_CTB_CLIENTE_INICIAL").Value) Then
                Codigo_Conta_de = Rst_PlanoDeContas_Configuracao.Fields("CD_CONTA_CTB_CLIENTE_INICIAL").Value
                Codigo_Conta_Ate = Rst_PlanoDeContas_Configuracao.Fields("CD_CONTA_CTB_CLIENTE_FINAL").Value
            End If

            Rst_PlanoDeContas_Configuracao.Close()
            Rst_PlanoDeContas_Configuracao = Nothing

            '        Padrão de Busca
            '        1 .TBL_CONTABIL_PLANO_CONTAS.XATRIBUTO = Conta Analítica
            '        2 .TBL_CONTABIL_PLANO_CONTAS.Nr_CPFCNPJ = Cliente

            Dim Rst_PlanoDeContas As New Recordset

            frm_Principal.st_Status.Text = "Aguarde... Verificando se o Cliente já possui conta no plano de contas da empresa logada."
            Application.DoEvents()

            With Rst_PlanoDeContas
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            If Not X_Conta_Estrangeira Then
                If usaContaCTBMatrizFilial Then
                    ' In SQL Server, SUBSTRING(x, 0, 11) returns characters 1 to 10, so it
                    ' compares the same ten characters as Mid(Cnpj, 1, 10). For example,
                    ' "1234567890123" is matched on "1234567890".
                    Padrao_Busca = String.Format("SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (SUBSTRING(NR_CPFCNPJ, 0, 11) = '{0}') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = {1})", Replace(Mid(Cnpj, 1, 10), "'", "''"), Cod_Empresa)
                Else
                    Padrao_Busca = String.Format("SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ = '{0}') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = {1})", Replace(Cnpj, "'", "''"), Cod_Empresa)
                End If
            Else
                ' Foreign clients have no CNPJ to match on, so the lookup uses the entity code
                ' instead.
                Padrao_Busca = String.Format("SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (CD_ENTIDADE = '{0}') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = {1})", Replace(Cd_Entidade, "'", "''"), Cod_Empresa)
            End If

            Abrir_RecordSet(Rst_PlanoDeContas, Padrao_Busca)
            Padrao_Busca = String.Empty

            If Rst_PlanoDeContas.RecordCount = 0 Then
                Dim Rst_Cliente As New Recordset
                With Rst_Cliente
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Dim Codigo_Conta_Proximo As Integer

                If Codigo_Conta_de > 0 Then
                    'Verifica se Já Existe Algum Intervalo de Clientes já Comprado
                    Padrao_Busca = String.Format("SELECT CD_EMPRESA, CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (CD_CONTA = (SELECT MAX(CD_CONTA) AS CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS AS TBL_CONTABIL_PLANO_CONTAS_1 WHERE (CD_EMPRESA = {0} AND CD_CONTA BETWEEN {1} AND {2}) GROUP BY CD_EMPRESA))", Cod_Empresa, Codigo_Conta_de, Codigo_Conta_Ate)

                    Abrir_RecordSet(Rst_Cliente, Padrao_Busca)
                    Padrao_Busca = String.Empty

                    If Rst_Cliente.RecordCount = 0 Then
                        ' Worked example with a range of 2000 to 2999: if no code is used, the new
                        ' code is 2000; if the highest is 2345, it becomes 2346; if it is 2999,
                        ' the branch below stops the process.
                        Codigo_Conta_Proximo = Codigo_Conta_de
                    Else
                        ' Only an exact hit on the final code stops generation. Any lower maximum
                        ' is simply incremented.
                        If Rst_Cliente.Fields("CD_CONTA").Value = Codigo_Conta_Ate Then
                            MsgBox(String.Format("Não Foi Possível Gerar a Conta Contábil do Cliente! {0} O Limite da Configuração Inicial/Final excedeu o Limite.", vbNewLine),
                                   MsgBoxStyle.Exclamation,
                                   My.Application.Info.Title)
                            Rst_Cliente.Close()
                            Rst_Cliente = Nothing
                            Rst_PlanoDeContas.Close()
                            Rst_PlanoDeContas = Nothing
                            Exit Function
                        End If
                        Codigo_Conta_Proximo = Rst_Cliente.Fields("CD_CONTA").Value + 1
                    End If
                Else
                    ' With no configured range, the new code is the company's highest code plus
                    ' one. If the company has no accounts yet, the recordset is empty, so reading
                    ' CD_CONTA raises and control goes to the Catch, which returns False.
                    Padrao_Busca = String.Format("SELECT CD_EMPRESA, CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (CD_CONTA = (SELECT MAX(CD_CONTA) AS CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS AS TBL_CONTABIL_PLANO_CONTAS_1 WHERE (CD_EMPRESA = {0}) GROUP BY CD_EMPRESA))", Cod_Empresa)

                    Abrir_RecordSet(Rst_Cliente, Padrao_Busca)
                    Padrao_Busca = String.Empty

                    Codigo_Conta_Proximo = Rst_Cliente.Fields("CD_CONTA").Value + 1
                End If

                ' Builds the abbreviation. Accents are removed, the characters - . : , & are
                ' stripped, the name is split on spaces, and the first letter of each word is
                ' kept, up to 10 letters. For example, "Comércio de Peças Ltda." gives "CdPL".
                ' Repeated spaces produce empty words, and these add nothing.
                Dim Vt_TmpNome_Curto() As String = Split(Replace(Replace(Replace(Replace(Replace(TirarAcento(NomeConta), "-", ""), ".", ""), ":", ""), ",", ""), "&", ""), " ")
                Dim TmpNome_Curto As String = ""

                For X = 0 To Vt_TmpNome_Curto.Length - 1
                    TmpNome_Curto = TmpNome_Curto & Mid(Vt_TmpNome_Curto(X), 1, 1)
                Next

                TmpNome_Curto = Mid(TmpNome_Curto, 1, 10)

                If Not X_Conta_Estrangeira Then
                    ' New accounts always get X_ATRIBUTO 1, level 5 and nature 'D', with
                    ' Codigo_Usuario recorded as both creator and updater. Quotes in the account
                    ' name are removed rather than doubled.
                    SQLInsere.Append("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS(X_ATRIBUTO,     CD_CONTA,    CD_EMPRESA, NR_NIVEL, NR_NATUREZA,       CD_USUARIO,     CD_USUARIOAT,                        DS_CONTA,       DS_ABREVIACAO, DS_CLASSIFICACAO, Nr_CPFCNPJ) ")
                    SQLInsere.Append(String.Format("VALUES                                   (       {0},  {1}, {2},      {3},     '{4}', {5}, {6}, '{7}','{8}', {9},   '{10}')",
                                      1, Codigo_Conta_Proximo, Cod_Empresa, 5, "D", Codigo_Usuario, Codigo_Usuario, Replace(NomeConta, "'", ""), Replace(TmpNome_Curto, "'", "''"), Cd_Classificacao, Replace(Cnpj, "'", "''")))
                Else
                    ' For foreign clients, the international registration number is stored in
                    ' Nr_CPFCNPJ and the entity code in CD_ENTIDADE. That is why the lookup above
                    ' can find this account again by CD_ENTIDADE.
                    SQLInsere.Append("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS(X_ATRIBUTO,    CD_CONTA,    CD_EMPRESA, NR_NIVEL, NR_NATUREZA,       CD_USUARIO,     CD_USUARIOAT,                         DS_CONTA,        DS_ABREVIACAO, DS_CLASSIFICACAO,                     Nr_CPFCNPJ,   CD_ENTIDADE) ")
                    SQLInsere.Append(String.Format("VALUES                                   (       {0}, {1}, {2},      {3},     '{4}', {5}, {6}, '{7}', '{8}', {9}, '{10}', '{11}') ",
                                      1, Codigo_Conta_Proximo, Cod_Empresa, 5, "D", Codigo_Usuario, Codigo_Usuario, Replace(NomeConta, "'", ""), Replace(TmpNome_Curto, "'", "''"), Cd_Classificacao,
                                      Replace(numeroRegistroInternacional, "'", "''"), Replace(Cd_Entidade, "'", "''")))
                End If

                ' The INSERT runs straight away on CnBanco; no transaction is opened here.
                CnBanco.Execute(SQLInsere.ToString)
                SQLInsere.Clear()

                Rst_Cliente.Close()
                Rst_Cliente = Nothing

                Codigo_Conta_Proximo = 0

            Else
                If Not X_Conta_Estrangeira Then
                    ' An existing account is renamed only when IsAtualizarContaContabil returns
                    ' True. Either way the function still ends with True.
                    If IsAtualizarContaContabil() = True Then
                        If usaContaCTBMatrizFilial Then
                            ' The matrix/branch rule renames every analytic account of the company
                            ' whose CNPJ shares the same first ten characters.
                            SQLInsere.Append(String.Format("UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS SET DS_CONTA = '{0}' WHERE (SUBSTRING(NR_CPFCNPJ, 0, 11) = '{1}') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = {2})", Replace(NomeConta, "'", ""), Replace(Mid(Cnpj, 1, 10), "'", "''"), Cod_Empresa))
                        Else
                            SQLInsere.Append(String.Format("UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS SET DS_CONTA = '{0}' WHERE (NR_CPFCNPJ = '{1}') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = {2})", Replace(NomeConta, "'", ""), Replace(Cnpj, "'", "''"), Cod_Empresa))
                        End If

                        CnBanco.Execute(SQLInsere.ToString)
                        SQLInsere.Clear()
                    End If
                Else
                    If IsAtualizarContaContabil() = True Then
                        ' The foreign update matches on the registration number, both as given and
                        ' with ".", "-" and "/" removed. For example, "12.345-6/7" also matches
                        ' "1234567". This differs from the lookup above, which used CD_ENTIDADE.
                        SQLInsere.Append(String.Format("UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS SET DS_CONTA = '{0}' WHERE ((NR_CPFCNPJ = '{1}') OR (NR_CPFCNPJ = '{2}')) AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = {3})", Replace(NomeConta, "'", ""), Replace(numeroRegistroInternacional, "'", "''"), Replace(Replace(Replace(Replace(numeroRegistroInternacional, ".", ""), "-", ""), "/", ""), "'", "''"), Cod_Empresa))

                        CnBanco.Execute(SQLInsere.ToString)
                        SQLInsere.Clear()
                    End If
                End If
            End If

            Rst_PlanoDeContas.Close()
            Rst_PlanoDeContas = Nothing

            Cd_Classificacao = String.Empty

            Gera_Conta_CTB_Clientes = True

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Declared without a return type and never assigned, so it returns Nothing. The per-company
    ''' results are ignored: a company that fails shows its own message, and the loop moves on to
    ''' the next one.
    ''' </summary>
    Function Gera_Conta_CTB_Clientes_Todas_Empresas(Cnpj As String, NomeConta As String, X_Conta_Estrangeira As Boolean, Cd_Entidade As String, Optional numeroRegistroInternacional As String = "")
        Try
            Dim Rst As New Recordset
            Dim Padrao_Busca As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Empresas."
            Application.DoEvents()

            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' State 1 is adStateOpen. Closing first lets the recordset be opened again with
                ' the new query.
                If .State = 1 Then .Close()
            End With

            Padrao_Busca = " SELECT CD_EMPRESA FROM DBO.TBL_EMPRESAS "

            Abrir_RecordSet(Rst, Padrao_Busca)
            Padrao_Busca = String.Empty

            ' Each CD_EMPRESA row is passed in turn as Cod_Empresa. Each call reads its own
            ' configuration and code range, so the same client can get a different account code in
            ' each company.
            If Rst.RecordCount > 0 Then
                While Rst.EOF = False
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Conta Contábil."
                    Application.DoEvents()

                    ' Each call opens and closes its own recordsets, so this outer recordset's
                    ' position is not affected between MoveNext calls.
                    Gera_Conta_CTB_Clientes(Cnpj, NomeConta, X_Conta_Estrangeira, Cd_Entidade, Rst.Fields("CD_EMPRESA").Value,
                                            numeroRegistroInternacional)
                    Rst.MoveNext()
                End While
            End If

            Rst.Close()
            Rst = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

#End Region

End Module
