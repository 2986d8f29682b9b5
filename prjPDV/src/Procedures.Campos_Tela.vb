' Keeps the point-of-sale forms in step with the database: it logs field edits into TBL_LOG, syncs
' a form's TBL_CONFIGURACOES_CAMPOS rows with its current controls and applies them, fills an ISS
' rate into a control, and loads branch defaults into Variaveis. Configura_Campos drives the field
' sync, running GravarCampos, AtualizarCampos, RemoverCamposSemReferencia and then
' ControlarCampos. Shared state lives in globals such as Codigo_Empresa, Codigo_Usuario and
' Variaveis, and progress is shown in frm_Principal's status bar. The public routines hand caught
' errors to Trata_Erros, while the private helpers let errors rise into Configura_Campos' handler.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Pririro
Imports Pririro.Fiscal
Imports nMivorio
Imports nMivorio_NFe
imports nMivorio.SATCFe

Imports nMivorio.Configuracoes.ConfiguracaoDosCampos
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios
Imports System.Web
Partial Module Procedures

    ''' <summary>
    ''' Compares two snapshots of a form's fields and writes one TBL_LOG row per slot that changed.
    ''' Both arrays are read at indexes 0 to 500, so each needs at least 501 entries, and each entry
    ''' has the form value + "Separa_Nome_Campo" + control name.
    ''' </summary>
    Sub Grava_Vetor_Dados_Tela(ByVal Formulario As Form, ByVal Tabela As String, ByVal Chave_PK_Tabela As String, ByVal Vetor_Dados_Atual() As String, ByVal Vetor_Dados_Anterior() As String)
        Try
            Dim i As Integer

            i = 0
            ' The first pass finds the key field to tell an edit of the same record from a switch
            ' to another record. Logging happens only when the key is unchanged or no key field
            ' was found.
            Do While i <= 500
                ' A VB string compared with Nothing is treated as "", so only slots that are
                ' non-empty in both snapshots are looked at here.
                If Vetor_Dados_Atual(i) <> Nothing And Vetor_Dados_Anterior(i) <> Nothing Then
                    Dim v_Dado_Novo() As String, v_Dado_Anterior() As String


                    ' Example: "123Separa_Nome_Campotxt_Codigo" splits into (0) = "123", the
                    ' value, and (1) = "txt_Codigo", the control name.
                    v_Dado_Novo = Split(Vetor_Dados_Atual(i), "Separa_Nome_Campo")
                    v_Dado_Anterior = Split(Vetor_Dados_Anterior(i), "Separa_Nome_Campo")

                    If v_Dado_Novo(1) = "txt_Codigo" Or v_Dado_Novo(1) = "lbl_Cod" Or v_Dado_Novo(1) = "lbl_ID" Then
                        ' If both key values are empty, the scan carries on to later slots.
                        If v_Dado_Anterior(0) <> "" Or v_Dado_Novo(0) <> "" Then
                            ' Same key means an edit of the loaded record, so the loop ends and
                            ' logging goes ahead. A different key means another record is on
                            ' screen, so nothing is logged.
                            If v_Dado_Anterior(0) = v_Dado_Novo(0) Then
                                Exit Do
                            Else
                                Exit Sub
                            End If
                        End If
                    End If
                End If


                i = i + 1
            Loop

            Dim Cod_Form As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = '" & Formulario.Name.Replace("'", "''") & "'", "", "", False)
            ' A form not registered in TBL_FORMULARIOS is logged with form code 0.
            If Not IsNumeric(Cod_Form) Then Cod_Form = 0
            i = 0
            Do While i <= 500
                ' Every slot whose whole entry differs becomes one log row. This includes slots
                ' where only the control name part differs.
                If Vetor_Dados_Anterior(i) <> Vetor_Dados_Atual(i) Then
                    Dim v_Dado_Novo() As String, v_Dado_Anterior() As String

                    v_Dado_Novo = Split(Vetor_Dados_Atual(i), "Separa_Nome_Campo")
                    v_Dado_Anterior = Split(Vetor_Dados_Anterior(i), "Separa_Nome_Campo")

                    ' The user, key, form, field, new value and old value go into one row stamped
                    ' with the server's GETDATE(). Caption and form name are cut to 100 and 200
                    ' characters, and quotes are doubled for the SQL literal.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_LOG " &
                      "(    CD_USUARIO,            CD_CHAVE_TABELA,        CD_FORMULARIO,           DS_FORMULARIO,            DS_NOMEFORM,          DT_LOG,         DS_CAMPO,                      DS_DADOS_ATUAIS,               DS_DADOS_ANTERIORES,              DS_TABELA)" &
                "VALUES                  (" & Codigo_Usuario & ",'" & Chave_PK_Tabela.Replace("'", "''") & "'," & Cod_Form & ", '" & Mid(Formulario.Text, 1, 100).Replace("'", "''") & "','" & Mid(Formulario.Name, 1, 200).Replace("'", "''") & "', GETDATE(), '" & v_Dado_Novo(1).Replace("'", "''") & "','" & v_Dado_Novo(0).Replace("'", "''") & "','" & v_Dado_Anterior(0).Replace("'", "''") & "','" & Tabela.Replace("'", "''") & "')")
                End If
                i = i + 1
            Loop
            frm_Principal.st_Status.Text = "Aguarde... Gravando Log de Alterações."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the stored field settings of this form and company up to date with the form's
    ''' configurable controls, then applies them to the controls.
    ''' </summary>
    Sub Configura_Campos(Formulario As Form)
        Dim TBL_CamposConfig As New ADODB.Recordset

        'Declaração de variaveis internas que será usado na configuração do grid dos campos
        Dim controlesFormulario As New ConfigurarCampos(Formulario)
        Dim nrCamposBanco As Integer
        Dim Objeto As New Control
        Dim dados As IList(Of ConfiguracaoCampo)
        Dim dadosFiltrados As IList(Of ConfiguracaoCampo)
        Dim vrs As String = String.Empty
        Dim vrsAtual As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
        ' One server timestamp and the running assembly version are used for every row written or
        ' updated in this call.
        Dim data As DateTime = Funcoes.Busca_DataHora_Servidor(5)

        Try
            TBL_CamposConfig.ActiveConnection = ConexaoBd.CnBanco
            TBL_CamposConfig.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            nrCamposBanco = Mivorio.Empresarial.Utilitarios.Funcoes.Busca_Count("TBL_CONFIGURACOES_CAMPOS", "DS_FORM_PESQUISA = '" & Formulario.Name.Replace("'", "''") & "' AND CD_EMPRESA = " & Codigo_Empresa)
            ' A form with no configurable controls drops any stored rows and skips the mapping
            ' step.
            If controlesFormulario.CamposConfiguraveis.Count = 0 Then
                If nrCamposBanco > 0 Then
                    RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TBL_CONFIGURACOES_CAMPOS WHERE DS_FORM_PESQUISA = '" & Formulario.Name.Replace("'", "''") & "' AND (CD_EMPRESA = " & Codigo_Empresa & ")")
                End If
                Exit Sub
            End If

            ' With no stored rows, fresh rows are written and then applied below.
            If nrCamposBanco <= 0 Then
                GravarCampos(Formulario.Name, controlesFormulario.CamposConfiguraveis, data, vrsAtual)
            Else
                ' Carrega os dados do banco filtrando somente dados conforme empresa e formulario
                frm_Principal.st_Status.Text = "Aguarde... Buscando Campos Configuráveis."
                dados = New List(Of ConfiguracaoCampo)(New ConfiguracaoCampo().CarregarCampos(CStr(Codigo_Empresa), Formulario.Name.ToString).ToList())

                ' These are the rows whose TabIndex was never set (null or 0).
                dadosFiltrados = New List(Of ConfiguracaoCampo)(dados.Where(Function(x) IsNothing(x.Nr_TabIndex) OrElse x.Nr_TabIndex = 0).ToList())

                ' Verifica a versão dos campos configurados no banco
                Dim camposAtuais As String = If(dados.Where(Function(x) Not IsNothing(x.Nr_Versao)).Count <= 0, String.Empty, dados.Where(Function(x) Not IsNothing(x.Nr_Versao)).FirstOrDefault.Nr_Versao)
                ' The stored version is taken from the first row that has one, or is empty when no
                ' row has a version.
                vrs = camposAtuais

                If nrCamposBanco <> controlesFormulario.CamposConfiguraveis.Count _
                    Or dadosFiltrados.Where(Function(x) IsNothing(x.Nr_Versao)).ToList.Count > 0 _
                    Or dadosFiltrados.Where(Function(x) IsNothing(x.Dt_Atualizacao)).ToList.Count > 0 _
                    Or vrs <> vrsAtual Then

                    frm_Principal.st_Status.Text = "Aguarde... Removendo Campos Anteriores."
                    RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TBL_CONFIGURACOES_CAMPOS WHERE DS_FORM_PESQUISA = '" & Formulario.Name.Replace("'", "''") & "' AND (CD_EMPRESA = " & Codigo_Empresa & ")")
                    GravarCampos(Formulario.Name, controlesFormulario.CamposConfiguraveis, data, vrsAtual)
                    ' The rows loaded before the DELETE are passed in, so the user's earlier
                    ' X_ENABLE and TabIndex choices are restored onto the rewritten rows.
                    AtualizarCampos(Formulario.Name, dados, controlesFormulario.CamposConfiguraveis, data, vrsAtual, Nothing)
                    RemoverCamposSemReferencia(Formulario)
                ElseIf nrCamposBanco = controlesFormulario.CamposConfiguraveis.Count _
                    AndAlso dadosFiltrados.Count > 0 Then
                    ' Counts agree but some rows lack a TabIndex, so they are updated in place
                    ' without deleting.
                    AtualizarCampos(Formulario.Name, dados, controlesFormulario.CamposConfiguraveis, data, vrsAtual, Nothing)
                    RemoverCamposSemReferencia(Formulario)
                End If
            End If

            ' Mapeamento de objetos do formulario
            Dim dadosform = New ConfiguracaoCampo().CarregarCampos(CStr(Codigo_Empresa), Formulario.Name.ToString)
            ' The rows are reloaded after any rewrite so ControlarCampos sees what is now stored,
            ' ordered by TabIndex.
            dados = New List(Of ConfiguracaoCampo)(dadosform.OrderBy(Function(ctrl) ctrl.Nr_TabIndex))
            ControlarCampos(dados, controlesFormulario.CamposDoFormulario)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    Sub Get_Aliquota_ISS(ByVal Ds_Campo As Control, ByVal Cod_Produto As String, ByVal Cod_Entidade As String)
        ' Nothing happens unless both codes are numeric, because each code goes straight into a
        ' SQL condition.
        If IsNumeric(Cod_Produto) AndAlso IsNumeric(Cod_Entidade) Then
            Try
                Dim Ds_Aliquota As String = ""


                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota ISS - Serviço."

                ' The material's own ISS rate comes first.
                Ds_Aliquota = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ISS", "TBL_MATERIAIS", "CD_MATERIAL = " & Cod_Produto, "", "", False)


                If Not IsNumeric(Ds_Aliquota) Then Ds_Aliquota = "0"


                ' A rate of 0, or a missing or non-numeric one, falls back to the rate stored for
                ' the entity (CD_ENTIDADE in SEL_ENTIDADES).
                If Ds_Aliquota <= 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota ISS - Cidade."

                    Ds_Aliquota = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ISS", "SEL_ENTIDADES", "CD_ENTIDADE = " & Cod_Entidade, "", "", False)


                    If Not IsNumeric(Ds_Aliquota) Then Ds_Aliquota = "0"
                End If

                ' A dot becomes a comma for display, e.g. "2.5" shows as "2,5". When neither
                ' lookup gives a number, the control gets "0".
                Ds_Campo.Text = Ds_Aliquota.Replace(".", ",")

                frm_Principal.st_Status.Text = "Pronto."
            Catch ex As Exception
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' After the configurable fields of a form were written again (GravarCampos), brings back what
    ''' was set for them before: each stored field keeps its X_ENABLE and TabIndex, a TabIndex never
    ''' set takes the control's own, and every row gets the current version and date.
    ''' </summary>
    Private Sub AtualizarCampos(ByVal NomeFormulario As String, ByVal DadosAnteriores As IList(Of ConfiguracaoCampo), ByVal ControlesDoFormulario As IList(Of Control),
                                ByVal DtAtualizacao As DateTime, ByVal Versao As String, ByVal NomesCampos As IList(Of String))
        For Each CT In ControlesDoFormulario
            ' With NomesCampos Nothing, every control is updated. Otherwise only the listed names
            ' are.
            If NomesCampos IsNot Nothing AndAlso Not NomesCampos.Contains(CT.Name) Then Continue For
            Dim Anterior = DadosAnteriores.FirstOrDefault(Function(x) x.Ds_Campo_Name = CT.Name)
            ' Example: the old row has Nr_TabIndex 0 and the control has TabIndex 7, so 7 is
            ' stored. An old value of 4 is kept as 4.
            Dim TabIndex As Integer = If(Anterior Is Nothing OrElse Not IsNumeric(Anterior.Nr_TabIndex) OrElse CInt(Anterior.Nr_TabIndex) = 0, CT.TabIndex, CInt(Anterior.Nr_TabIndex))
            Dim X_Enable As Boolean = If(Anterior Is Nothing, CT.Visible, Anterior.X_Enable)
            ' The values are bound to the "?" placeholders by position, so their order must match
            ' the SQL text. An UPDATE touches only rows that already exist, which is why
            ' GravarCampos runs first.
            RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(
                "UPDATE DBO.TBL_CONFIGURACOES_CAMPOS SET X_ENABLE = ?, NR_TABINDEX = ?, NR_VERSAO = ?, DT_ATUALIZACAO = ? WHERE CD_EMPRESA = ? AND DS_FORM_PESQUISA = ? AND DS_CAMPO_NAME = ?",
                X_Enable, TabIndex, Versao, DtAtualizacao, CInt(Variaveis.Codigo_Empresa), NomeFormulario, CT.Name)
        Next
    End Sub

    ''' <summary>
    ''' Deletes the stored field settings of the form whose control no longer exists on it.
    ''' </summary>
    Private Sub RemoverCamposSemReferencia(ByVal Formulario As Form)
        ' Names come from CamposDoFormulario, not CamposConfiguraveis. A row whose control still
        ' exists on the form is kept even if that control is no longer configurable.
        Dim Nomes = New nMivorio.Configuracoes.ConfiguracaoDosCampos.ConfigurarCampos(Formulario).CamposDoFormulario.Select(Function(c) c.Name).ToList()
        For Each Campo In New ConfiguracaoCampo().CarregarCampos(CStr(Variaveis.Codigo_Empresa), Formulario.Name)
            If Not Nomes.Contains(Campo.Ds_Campo_Name) Then
                RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(
                    "DELETE FROM DBO.TBL_CONFIGURACOES_CAMPOS WHERE CD_EMPRESA = ? AND DS_FORM_PESQUISA = ? AND DS_CAMPO_NAME = ?",
                    CInt(Variaveis.Codigo_Empresa), Formulario.Name, Campo.Ds_Campo_Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies the stored settings to the form's controls: a field switched off (X_ENABLE 0) is
    ''' hidden, and each field takes its stored TabIndex. Dados comes ordered by TabIndex.
    ''' </summary>
    Private Sub ControlarCampos(ByVal Dados As IList(Of ConfiguracaoCampo), ByVal CamposDoFormulario As IList(Of Control))
        For Each Campo In Dados
            ' Stored rows with no matching control are skipped.
            Dim CT = CamposDoFormulario.FirstOrDefault(Function(c) c.Name = Campo.Ds_Campo_Name)
            If CT Is Nothing Then Continue For
            ' Visibility follows X_ENABLE both ways, so an enabled row also shows a control that
            ' was hidden.
            CT.Visible = Campo.X_Enable
            ' A TabIndex of 0 or a missing one leaves the control's own design-time order in
            ' place.
            If IsNumeric(Campo.Nr_TabIndex) AndAlso CInt(Campo.Nr_TabIndex) > 0 Then CT.TabIndex = CInt(Campo.Nr_TabIndex)
        Next
    End Sub

    ''' <summary>
    ''' Loads this branch's defaults used when a sale or document starts: the stock location
    ''' (CD_ALMOXARIFADO_PADRAO of the branch), and the till's default customer (CD_CLIENTE_PADRAO of
    ''' TBL_PDV_CONFIGURACOES: code, name and CPF/CNPJ) and payment method (CD_FORMA_PAGAMENTO_PADRAO),
    ''' which stand when no other is given; Abrir_Cupom_Global refuses a sale without the customer.
    ''' </summary>
    Public Sub Get_Dados_Padrao()
        Try
            ' retornarValorConsulta falls back to the given default (0 or empty) when nothing is
            ' found.
            Variaveis.Codigo_Almoxarifado_Padrao = retornarValorConsulta(Of Long)(
                "SELECT CD_ALMOXARIFADO_PADRAO FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_EMPRESA = " & CLng(Variaveis.Codigo_Empresa) & " AND CD_FILIAL = " & CLng(Variaveis.Codigo_Filial), 0, False)
            Dim Cd_Cliente_Padrao As Long = retornarValorConsulta(Of Long)(
                "SELECT CD_CLIENTE_PADRAO FROM DBO.TBL_PDV_CONFIGURACOES WHERE CD_EMPRESA = " & CLng(Variaveis.Codigo_Empresa) & " AND CD_FILIAL = " & CLng(Variaveis.Codigo_Filial), 0, False)
            ' The CPF/CNPJ is looked up only for a real customer code. Without a default customer
            ' it stays empty, and Cd_Cliente becomes 0.
            Variaveis.Nr_CNPJ_Cliente_Padrao = If(Cd_Cliente_Padrao > 0,
                retornarValorConsulta(Of String)("SELECT NR_CPFCNPJ FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & Cd_Cliente_Padrao, String.Empty, False), String.Empty)
            Variaveis.Cd_Cliente = Cd_Cliente_Padrao
            ' A null name from the lookup is stored as an empty string.
            Variaveis.Ds_Cliente = If(RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(
                "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", Cd_Cliente_Padrao), String.Empty)
            Variaveis.Cd_Forma_Pagamento = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Long)(
                "SELECT CD_FORMA_PAGAMENTO_PADRAO FROM DBO.TBL_PDV_CONFIGURACOES WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", CLng(Variaveis.Codigo_Empresa), CLng(Variaveis.Codigo_Filial))
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

End Module
