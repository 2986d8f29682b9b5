' Windows form that looks up an entity's pending credit records in one of two ways: it replays
' history saved in four local tables, or it runs a paid query on a remote web service and saves
' the result. The Validating handler checks the entity code typed in txt_Entidade and fills the
' name label and the CPF/CNPJ label that the live query sends. The search key runs Validate first
' and then Get_Pedencias. Get_Pedencias counts saved rows, lets the user choose history or a new
' query, and binds four grids; for a new query it also writes a charge record plus one history row
' per grid row. The search and exit buttons are replayed as keys through SendKeys, so the form's
' KeyDown handler holds their actions.
#Region "Imports"

#End Region

Public Class frm_Consulta_Pendencias_Serasa

#Region "Variáveis"

    Dim TbPermissoes As New ADODB.Recordset

#End Region

#Region "Procedimentos"

    ''' <summary>
    ''' Sets the menu bar's ImageList and each button icon from the shared image list on
    ''' frm_Principal, picking icons by fixed index. Reordering that list therefore changes which
    ''' icon each button shows. A missing index raises an exception, which Trata_Erros reports, and
    ''' the rest of the form load goes on.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Me.nav_Bar.ImageList = frm_Principal.img_Menus
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Limpar.Image = frm_Principal.img_Menus.Images(23)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a grid cell value into text for a single-quoted SQL literal. Nothing and DBNull become
    ''' an empty string, and each apostrophe is doubled, so D'Ávila is written as D''Ávila and the
    ''' quotes around the value in the INSERT stay balanced. Non-string values go through CStr and
    ''' so take the current culture's formatting.
    ''' </summary>
    Private Function Escapa_Aspas_Sql(ByVal Valor As Object) As String
        If Valor Is Nothing OrElse IsDBNull(Valor) Then Return ""
        Return CStr(Valor).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Main flow of the form: checks the entity code, reads the service login pair stored for the
    ''' current company and branch, then either shows saved history or runs a new charged query. It
    ''' expects txt_Entidade to hold a numeric entity code. It also expects lbl_NrCPFCNPJ to be
    ''' filled already, by the Validating handler or by the Shown handler, because that label is
    ''' what the live query sends. Status text on frm_Principal changes before each slow step, and
    ''' Application.DoEvents lets it repaint.
    ''' </summary>
    Private Sub Get_Pedencias()
        Try
            '-----------------------------------------------------------------------
            ' VERIFICA A VALIDAÇÃO DOS CAMPOS
            '-----------------------------------------------------------------------
            If IsNumeric(txt_Entidade.Text) = False Then
                ' A non-numeric code only records an ErrorProvider message on txt_Entidade here.
                ' The check that follows sees that pending error and stops before any database or
                ' web call.
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código do Produto é Obrigatório.")
            End If

            ' The check is given the whole form rather than one control. When it reports True the
            ' user gets the warning and focus moves to the field in error. This exit comes before
            ' Loading_Inicia, so there is no loading state to close.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            Call Loading_Inicia()

            Dim CpfCnpjUsuario As String
            Dim CpfCnpjSenha As String

            frm_Principal.st_Status.Text = "Aguarde... Buscando Usuário Serasa."
            Application.DoEvents()

            ' Both login values come from the same configuration row, keyed by the globals
            ' Codigo_Filial and Codigo_Empresa. DS_EMAIL is later passed as the service user and
            ' DS_EMAIL_SENHA as its stored password.
            CpfCnpjUsuario = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_EMAIL", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Senha Serasa."
            Application.DoEvents()

            CpfCnpjSenha = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_EMAIL_SENHA", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa)

            '------------------------------------------------------------------------
            ' VERIFICA SE A CONFIGURAÇÃO DAS CONSULTAS SERASA ESTÁ OK.
            '------------------------------------------------------------------------
            If Trim(CpfCnpjUsuario) = "" Or Trim(CpfCnpjSenha) = "" Then
                ' A blank value, including one of spaces only, means the query cannot run.
                ' Loading_Fim is called here because Loading_Inicia has already run.
                MsgBox("Dados para Consulta Serasa não Configurados! Verifique as Configurações." & vbNewLine & "[Menu / Gerenciador Empresa / Configurações Serasa].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Cursor.Current = Cursors.Default
                Call Loading_Fim()
                Exit Sub
            End If

            Dim sql As String = ""
            Dim BsPendenciasFinanceira As New BindingSource
            Dim BsPendenciasVarejo As New BindingSource
            Dim BsPendenciasBacen As New BindingSource
            Dim BSPendenciasAlertas As New BindingSource

            Dim DsPendenciasFinanceira As New DataSet
            Dim DsPendenciasVarejo As New DataSet
            Dim DsPendenciasBacen As New DataSet
            Dim DsPendenciasAlertas As New DataSet

            Dim QtConsultas_Pendencias_Financeira As Long
            Dim QtConsultas_Pendencias_Varejo As Long
            Dim QtConsultas_Pendencias_Bacen As Long
            Dim QtConsultas_Pendencias_Alertas As Long

            ' Each count is the number of rows saved for this entity in one of the four history
            ' tables. A completed live query always writes at least one financial row, a
            ' placeholder when the service returns none. So after any completed live query the
            ' entity has history, and the next run offers to show it.
            QtConsultas_Pendencias_Financeira = Busca_Count("TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_FINANCEIRO", "CD_ENTIDADE = " & txt_Entidade.Text)
            QtConsultas_Pendencias_Varejo = Busca_Count("TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_VAREJO", "CD_ENTIDADE = " & txt_Entidade.Text)
            QtConsultas_Pendencias_Bacen = Busca_Count("TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_BACEN", "CD_ENTIDADE = " & txt_Entidade.Text)
            QtConsultas_Pendencias_Alertas = Busca_Count("TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_ALERTAS", "CD_ENTIDADE = " & txt_Entidade.Text)

            Dim Resposta As Boolean = False

            ' History mode is chosen only when some table has rows and the user answers Yes. The
            ' No button is the default, so pressing Enter falls through to the live-query branch,
            ' which still asks for its own confirmation. Example: counts 0, 2, 0, 0 and the answer
            ' Yes give Resposta = True.
            If QtConsultas_Pendencias_Financeira > 0 Or QtConsultas_Pendencias_Varejo > 0 Or QtConsultas_Pendencias_Bacen > 0 Or QtConsultas_Pendencias_Alertas > 0 Then
                If MsgBox("Existem Dados de Consulta Anteriores!" & vbNewLine & vbNewLine & "Deseja Visualizar os Dados da Consulta Anteriror?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    Resposta = True
                End If
            End If

            ' The consultation-date columns are hidden at the start of every run. They are shown
            ' again only for history, where DT_CONSULTA, sorted newest first, separates rows that
            ' came from different past queries.
            dgv_Pendencias_Financeiras.Columns("DS_PENDENCIA_FINANCEIRA_DT_CONSULTA").Visible = False
            dgv_Pendencias_Varejo.Columns("DS_PENDENCIAS_VAREJO_DT_CONSULTA").Visible = False
            dgv_Pendencias_Bacen.Columns("DS_PENDENCIAS_BACEN_DT_CONSULTA").Visible = False
            dgv_Pendencias_Alertas.Columns("DS_PENDENCIAS_ALERTA_DT_CONSULTA").Visible = False

            If Resposta = True Then
                dgv_Pendencias_Financeiras.Columns("DS_PENDENCIA_FINANCEIRA_DT_CONSULTA").Visible = True
                dgv_Pendencias_Varejo.Columns("DS_PENDENCIAS_VAREJO_DT_CONSULTA").Visible = True
                dgv_Pendencias_Bacen.Columns("DS_PENDENCIAS_BACEN_DT_CONSULTA").Visible = True
                dgv_Pendencias_Alertas.Columns("DS_PENDENCIAS_ALERTA_DT_CONSULTA").Visible = True

                ' The aliases in each history SELECT (ITEM, DATAOCORRENCIA, VALOR and the rest)
                ' are the names the bound grid sees. AutoGenerateColumns is off, so the grid keeps
                ' only its designer columns and adds none for these fields. Rows come newest
                ' consultation first.
                sql = "SELECT CD_ITEM AS ITEM, DT_CONSULTA, DT_OCORRENCIA AS DATAOCORRENCIA, DS_MODALIDADE AS MODALIDADE, DS_AVALISTA AS AVALISTA, DS_VALOR AS VALOR, DS_CONTRATO AS CONTRATO, DS_ORIGEM AS ORIGEM, DS_SIGLA AS SIGLA FROM DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_FINANCEIRO WHERE CD_ENTIDADE = " & txt_Entidade.Text & " ORDER BY DT_CONSULTA DESC"
                Dim adp As New OleDb.OleDbDataAdapter(sql, CnBanco.ConnectionString)
                ' Fill creates the table inside the DataSet. DataMember is then read from
                ' Tables(0).TableName, so the binding follows whatever name Fill gave the table
                ' instead of a fixed one. Each adapter opens its own OleDb connection from
                ' CnBanco.ConnectionString, separate from the ADO connection object.
                adp.Fill(DsPendenciasFinanceira, 0)
                BsPendenciasFinanceira.DataSource = DsPendenciasFinanceira
                BsPendenciasFinanceira.DataMember = DsPendenciasFinanceira.Tables(0).TableName
                ' nav_Bar is reassigned for each grid, and each assignment replaces the one
                ' before. After all four blocks the navigator follows the alerts source only; the
                ' same holds in the live branch.
                nav_Bar.BindingSource = BsPendenciasFinanceira
                dgv_Pendencias_Financeiras.DataSource = BsPendenciasFinanceira

                sql = "SELECT CD_ITEM AS ITEM, DT_CONSULTA, DS_AGENCIA AS NUMEROAGENCIA, DS_ORIGEM_OCORRENCIA AS ORIGEMOCORRENCIA, DS_SIGLA AS SIGLA, DS_NUMERO_LOJA_FILIAL AS NUMEROLOJAFILIAL FROM DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_VAREJO WHERE CD_ENTIDADE = " & txt_Entidade.Text & " ORDER BY DT_CONSULTA DESC"
                Dim adp2 As New OleDb.OleDbDataAdapter(sql, CnBanco.ConnectionString)
                adp2.Fill(DsPendenciasVarejo, 0)
                BsPendenciasVarejo.DataSource = DsPendenciasVarejo
                BsPendenciasVarejo.DataMember = DsPendenciasVarejo.Tables(0).TableName
                nav_Bar.BindingSource = BsPendenciasVarejo
                dgv_Pendencias_Varejo.DataSource = BsPendenciasVarejo

                sql = "SELECT CD_ITEM AS ITEM, DT_CONSULTA, DS_TOTAL_CHEQUE_SEM_FUNDO AS TOTALCHEQUESSEMFUNDO, DS_AGENCIA AS NUMEROAGENCIA, DT_OCORRENCIA_ANTIGA AS DATAOCORRENCIAANTIGA, DT_OCORRENCIA_RECENTE AS DATAOCORRENCIARECENTE, DS_BANCO AS NOMEFANTASIABANCO FROM DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_BACEN WHERE CD_ENTIDADE = " & txt_Entidade.Text & " ORDER BY DT_CONSULTA DESC"
                Dim adp3 As New OleDb.OleDbDataAdapter(sql, CnBanco.ConnectionString)
                adp3.Fill(DsPendenciasBacen, 0)
                BsPendenciasBacen.DataSource = DsPendenciasBacen
                BsPendenciasBacen.DataMember = DsPendenciasBacen.Tables(0).TableName
                nav_Bar.BindingSource = BsPendenciasBacen
                dgv_Pendencias_Bacen.DataSource = BsPendenciasBacen

                sql = "SELECT CD_ITEM AS ITEM, DT_CONSULTA, DS_TOTAL_MENSAGEM AS TOTALMENSAGENS, DS_MENSAGEM AS MENSAGEM, DS_DDD AS DDD1, DS_FONE AS FONE1 FROM DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_ALERTAS WHERE CD_ENTIDADE = " & txt_Entidade.Text & " ORDER BY DT_CONSULTA DESC"
                Dim adp4 As New OleDb.OleDbDataAdapter(sql, CnBanco.ConnectionString)
                adp4.Fill(DsPendenciasAlertas, 0)
                BSPendenciasAlertas.DataSource = DsPendenciasAlertas
                BSPendenciasAlertas.DataMember = DsPendenciasAlertas.Tables(0).TableName
                nav_Bar.BindingSource = BSPendenciasAlertas
                dgv_Pendencias_Alertas.DataSource = BSPendenciasAlertas

            Else
                '-------------------------------------------------------------------------------------------
                ' CONFIRMA A CONSULTA SERASA
                '-------------------------------------------------------------------------------------------
                If MsgBox("Confirma Consulta Pendências Serasa?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    ' Declining here ends the run before any charged service call is made; No is
                    ' the default button.
                    Call Loading_Fim()
                    Exit Sub
                End If

                Dim crypto As New Cryptografia
                Dim Serasa As New Serasa_WS.ConsultaCPFWebService

                ' The endpoint is set on the proxy before use, which replaces the address the
                ' proxy would otherwise call.
                Serasa.Url = "https://www.consultacpf.com/webservices/producao/consultacpf.asmx"

                '-------------------------------------------------------------------------------------------
                ' CAPTURA SALDO ATUAL PARA CONFERÊNCIA COM O SALDO APÓS CONSULTA SERASA
                '-------------------------------------------------------------------------------------------
                frm_Principal.st_Status.Text = "Aguarde... Buscando Saldo Consulta Serasa."
                Application.DoEvents()

                Dim Consulta_Saldo_Antes As String
                ' The balance is read both before and after the detailed query, and the difference
                ' between the two readings is taken as the charge for this query. The stored
                ' password goes through crypto.clsCrypto with False on each of the three calls.
                Consulta_Saldo_Antes = Serasa.ConsultaSaldoCliente(CpfCnpjUsuario, crypto.clsCrypto(CpfCnpjSenha, False)).Saldo

                '-------------------------------------------------------------------------------------------
                ' INICIA CONSULTA SERASA
                '-------------------------------------------------------------------------------------------
                Dim Resultado_Consulta_Serasa As Serasa_WS.SERASAConsultaDetalhada

                ' The document sent is the label text, not txt_Entidade, so the label must belong
                ' to the entity being queried. A Status of False shows the service's Mensagem and
                ' stops before anything is written to the database.
                Resultado_Consulta_Serasa = Serasa.ConsultaDetalhadaSERASA(CpfCnpjUsuario, crypto.clsCrypto(CpfCnpjSenha, False), lbl_NrCPFCNPJ.Text)

                If Resultado_Consulta_Serasa.Status = False Then
                    Call Loading_Fim()
                    MsgBox(Resultado_Consulta_Serasa.Mensagem, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                '-------------------------------------------------------------------------------------------
                ' CARREGA SALDO APÓS CONSULTA SERASA
                '-------------------------------------------------------------------------------------------
                frm_Principal.st_Status.Text = "Aguarde... Buscando Saldo Consulta Serasa."
                Application.DoEvents()

                Dim Consulta_Saldo_Depois As String
                Consulta_Saldo_Depois = Serasa.ConsultaSaldoCliente(CpfCnpjUsuario, crypto.clsCrypto(CpfCnpjSenha, False)).Saldo

                ' A balance reading that is not numeric counts as 0, so the subtraction below
                ' never meets text. Example: a before value of '100' and an unreadable after value
                ' give a charge of 100 - 0 = 100.
                If IsNumeric(Consulta_Saldo_Antes) = False Then
                    Consulta_Saldo_Antes = "0"
                End If

                If IsNumeric(Consulta_Saldo_Depois) = False Then
                    Consulta_Saldo_Depois = "0"
                End If

                ' Subtracting the two strings converts them to Double under late binding, and the
                ' result is stored back as text in the current culture. Example: before 50 and
                ' after 47.5 give 2.5, held as '2,5' on a comma-decimal culture and as '2.5'
                ' otherwise.
                Dim Lacuna As String = Consulta_Saldo_Antes - Consulta_Saldo_Depois

                '-------------------------------------------------------------------------------------------
                ' GRAVA HISTÓRICO DA CONSULTA SERASA
                '-------------------------------------------------------------------------------------------
                frm_Principal.st_Status.Text = "Aguarde... Gravando Histórico Consulta Serasa."
                Application.DoEvents()

                ' Writes one summary row per live query, holding the balance before the query and
                ' the charge. CDbl followed by conversion to text uses the culture's decimal
                ' separator, and Replace turns a comma into a dot so the numeric literal is valid
                ' SQL: 2,5 is written as 2.5. CD_ENTIDADE and Codigo_Usuario go in unquoted, so
                ' both must be numeric text.
                CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA (" & _
                                "    CD_ENTIDADE," & _
                                "                  CD_USUARIO," & _
                                "          DS_TIPO_CONSULTA," & _
                                "         VL_SALDO_ANTES_CONSULTA," & _
                                "                         VL_CONSULTA)" &
                                "VALUES                                                  (" & txt_Entidade.Text & ", " & Codigo_Usuario & ", " & _
                                "'CONSULTA PENDENCIAS', " & Replace(CDbl(Consulta_Saldo_Antes), ",", ".") & ", " & _
                                Replace(CDbl(Lacuna), ",", ".") & ")")

                ' Stores frm_Nome in frm_Chamou only while frm_Chamou is still empty, so a value
                ' already set elsewhere is kept.
                If Variaveis.frm_Chamou = "" Then
                    Variaveis.frm_Chamou = Variaveis.frm_Nome
                End If

                frm_Principal.st_Status.Text = "Aguarde... Carregando Pendências."
                Application.DoEvents()

                '-----------------------------------------------------------------------------------------------------------------------------------
                ' FINANCEIRAS
                '-----------------------------------------------------------------------------------------------------------------------------------
                BsPendenciasFinanceira.DataSource = Resultado_Consulta_Serasa.Pendencias
                ' All four sources share the DataSet in Pendencias and differ only in DataMember.
                ' The tables PendenciasFinanceiras, PendenciasVarejo, PendenciasBACEN and
                ' AlertaDocumentos must exist in the service result. Tables(name) returns Nothing
                ' for a missing name, and reading its TableName then throws into the Catch at the
                ' end of this method.
                BsPendenciasFinanceira.DataMember = Resultado_Consulta_Serasa.Pendencias.Tables("PendenciasFinanceiras").TableName
                nav_Bar.BindingSource = BsPendenciasFinanceira
                dgv_Pendencias_Financeiras.DataSource = BsPendenciasFinanceira

                '-----------------------------------------------------------------------------------------------------------------------------------
                ' VAREJO
                '-----------------------------------------------------------------------------------------------------------------------------------
                BsPendenciasVarejo.DataSource = Resultado_Consulta_Serasa.Pendencias
                BsPendenciasVarejo.DataMember = Resultado_Consulta_Serasa.Pendencias.Tables("PendenciasVarejo").TableName
                nav_Bar.BindingSource = BsPendenciasVarejo
                dgv_Pendencias_Varejo.DataSource = BsPendenciasVarejo

                '-----------------------------------------------------------------------------------------------------------------------------------
                ' BACEN
                '-----------------------------------------------------------------------------------------------------------------------------------
                BsPendenciasBacen.DataSource = Resultado_Consulta_Serasa.Pendencias
                BsPendenciasBacen.DataMember = Resultado_Consulta_Serasa.Pendencias.Tables("PendenciasBACEN").TableName
                nav_Bar.BindingSource = BsPendenciasBacen
                dgv_Pendencias_Bacen.DataSource = BsPendenciasBacen

                '-----------------------------------------------------------------------------------------------------------------------------------
                ' ALERTAS
                '-----------------------------------------------------------------------------------------------------------------------------------
                BSPendenciasAlertas.DataSource = Resultado_Consulta_Serasa.Pendencias
                BSPendenciasAlertas.DataMember = Resultado_Consulta_Serasa.Pendencias.Tables("AlertaDocumentos").TableName
                nav_Bar.BindingSource = BSPendenciasAlertas
                dgv_Pendencias_Alertas.DataSource = BSPendenciasAlertas

                '-----------------------------------------------------------------------------------------------------------------------------------
                ' GRAVA HISTORICO PENDÊNCIAS FINANCEIRAS
                '-----------------------------------------------------------------------------------------------------------------------------------
                If dgv_Pendencias_Financeiras.RowCount > 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Histórico Financeiro Serasa."
                    Application.DoEvents()
                    For v As Integer = 0 To dgv_Pendencias_Financeiras.RowCount - 1
                        CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_FINANCEIRO (" & _
                                                    "    CD_ENTIDADE," & _
                                                    "                  CD_USUARIO," & _
                                                    "              CD_ITEM," & _
                                                    "                                                                                                       DT_OCORRENCIA," & _
                                                    "                                                                                                             DS_MODALIDADE," & _
                                                    "                                                                                                        DS_AVALISTA," & _
                                                    "                                                                                                        DS_VALOR," & _
                                                    "                                                                                                        DS_CONTRATO," & _
                                                    "                                                                                                        DS_ORIGEM," & _
                                                    "                                                                                                        DS_SIGLA)" & _
                                                    "VALUES                                                             (" & txt_Entidade.Text & ", " & Codigo_Usuario & ", '" & Escapa_Aspas_Sql(dgv_Pendencias_Financeiras.Rows(v).Cells("DS_PENDENCIA_FINANCEIRA_ITEM").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Financeiras.Rows(v).Cells("DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Financeiras.Rows(v).Cells("DS_PENDENCIA_FINANCEIRA_MODALIDADE").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Financeiras.Rows(v).Cells("DS_PENDENCIA_FINANCEIRA_AVALISTA").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Financeiras.Rows(v).Cells("DS_PENDENCIA_FINANCEIRA_VALOR").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Financeiras.Rows(v).Cells("DS_PENDENCIA_FINANCEIRA_CONTRATO").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Financeiras.Rows(v).Cells("DS_PENDENCIA_FINANCEIRA_ORIGEM").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Financeiras.Rows(v).Cells("DS_PENDENCIA_FINANCEIRA_SIGLA").Value) & "')")
                    Next
                Else
                    ' With no financial rows, a single placeholder row is saved instead. It uses
                    ' item '1', the server's GETDATE() as occurrence date, a nothing-found text
                    ' and amount '0,00'. This placeholder is why the financial history count is
                    ' above zero after any completed live query. The other three tables get no
                    ' placeholder when their result is empty.
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Histórico Financeiro Serasa."
                    Application.DoEvents()
                    CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_FINANCEIRO (" & _
                                                    "    CD_ENTIDADE," & _
                                                    "                  CD_USUARIO," & _
                                                    "          CD_ITEM, DT_OCORRENCIA, DS_MODALIDADE, " & _
                                                    " DS_AVALISTA,                                       " & _
                                                    " DS_VALOR, DS_CONTRATO, DS_ORIGEM, DS_SIGLA)" & _
                                                    "VALUES                                                            (" & txt_Entidade.Text & ", " & Codigo_Usuario & ", '1', " & _
                                                    "     GETDATE(),      'ND', 'NENHUMA RESTRIÇÃO LOCALIZADA PARA ENTIDADE ATUAL', '0,00', 'ND', 'ND', 'ND')")
                End If
                '-----------------------------------------------------------------------------------------------------------------------------------
                ' GRAVA HISTORICO PENDÊNCIAS VAREJO
                '-----------------------------------------------------------------------------------------------------------------------------------
                If dgv_Pendencias_Varejo.RowCount > 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Histórico Varejo Serasa."
                    Application.DoEvents()
                    ' Same pattern as the financial block but with no placeholder. An empty retail
                    ' result writes nothing, so this table's history count can stay 0 while the
                    ' financial count does not.
                    For v As Integer = 0 To dgv_Pendencias_Varejo.RowCount - 1
                        ' Values are matched to columns by position, so the column list and the
                        ' VALUES list must stay in the same order. For example, the cell named
                        ' DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA goes into DS_AGENCIA.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_VAREJO (" & _
                                                    "    CD_ENTIDADE," & _
                                                    "                  CD_USUARIO," & _
                                                    "              CD_ITEM," & _
                                                    "                                                                                           DS_AGENCIA," & _
                                                    "                                                                                                   DS_ORIGEM_OCORRENCIA," & _
                                                    "                                                                                           DS_SIGLA," & _
                                                    "                                                                                            DS_NUMERO_LOJA_FILIAL)" & _
                                                    "VALUES                                                         (" & txt_Entidade.Text & ", " & Codigo_Usuario & ", '" & Escapa_Aspas_Sql(dgv_Pendencias_Varejo.Rows(v).Cells("DS_PENDENCIAS_VAREJO_ITEM").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Varejo.Rows(v).Cells("DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Varejo.Rows(v).Cells("DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Varejo.Rows(v).Cells("DS_PENDENCIAS_VAREJO_SIGLA").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Varejo.Rows(v).Cells("DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL").Value) & "')")
                    Next
                End If
                '-----------------------------------------------------------------------------------------------------------------------------------
                ' GRAVA HISTORICO PENDÊNCIAS BACEN
                '-----------------------------------------------------------------------------------------------------------------------------------
                If dgv_Pendencias_Bacen.RowCount > 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Histórico Bacen Serasa."
                    Application.DoEvents()
                    For v As Integer = 0 To dgv_Pendencias_Bacen.RowCount - 1
                        ' Eight values for eight columns: entity, user and item first, then the
                        ' five cells in the same order as the column list. The two occurrence
                        ' dates are stored as quoted text copied from the grid cells.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_BACEN (" & _
                                                    "    CD_ENTIDADE," & _
                                                    "                  CD_USUARIO," & _
                                                    "              CD_ITEM," & _
                                                    "                                                                                         DS_TOTAL_CHEQUE_SEM_FUNDO," & _
                                                    "                                                                                          DS_AGENCIA," & _
                                                    "                                                                                                DT_OCORRENCIA_ANTIGA," & _
                                                    "                                                                                                      DT_OCORRENCIA_RECENTE," & _
                                                    "                                                                                                      DS_BANCO)" & _
                                                    "VALUES                                                        (" & txt_Entidade.Text & ", " & Codigo_Usuario & ", '" & Escapa_Aspas_Sql(dgv_Pendencias_Bacen.Rows(v).Cells("DS_PENDENCIAS_BACEN_ITEM").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Bacen.Rows(v).Cells("DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Bacen.Rows(v).Cells("DS_PENDENCIAS_BACEN_NUMERO_AGENCIA").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Bacen.Rows(v).Cells("DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Bacen.Rows(v).Cells("DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Bacen.Rows(v).Cells("DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO").Value) & "')")
                    Next
                End If
                '-----------------------------------------------------------------------------------------------------------------------------------
                ' GRAVA HISTORICO PENDÊNCIAS ALERTAS
                '-----------------------------------------------------------------------------------------------------------------------------------
                If dgv_Pendencias_Alertas.RowCount > 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Histórico Alertas Serasa."
                    Application.DoEvents()
                    For v As Integer = 0 To dgv_Pendencias_Alertas.RowCount - 1
                        ' Same row-by-row save for alerts: entity, user and item first, then
                        ' total, message, area code and phone in column order, each escaped and
                        ' quoted.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA_ALERTAS (" & _
                                                    "    CD_ENTIDADE," & _
                                                    "                  CD_USUARIO," & _
                                                    "              CD_ITEM," & _
                                                    "                                                                                             DS_TOTAL_MENSAGEM," & _
                                                    "                                                                                             DS_MENSAGEM," & _
                                                    "                                                                                             DS_DDD," & _
                                                    "                                                                                              DS_FONE)" & _
                                                    "VALUES                                                          (" & txt_Entidade.Text & ", " & Codigo_Usuario & ", '" & Escapa_Aspas_Sql(dgv_Pendencias_Alertas.Rows(v).Cells("DS_PENDENCIAS_ALERTA_ITEM").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Alertas.Rows(v).Cells("DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Alertas.Rows(v).Cells("DS_PENDENCIAS_ALERTA_MENSAGEM").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Alertas.Rows(v).Cells("DS_PENDENCIAS_ALERTA_DDD").Value) & "', " & _
                                                    "'" & Escapa_Aspas_Sql(dgv_Pendencias_Alertas.Rows(v).Cells("DS_PENDENCIAS_ALERTA_FONE").Value) & "')")
                    Next
                End If

                ' Loading is ended before the summary box below is shown. The Loading_Fim call
                ' after the If also runs on this path.
                Call Loading_Fim()

                ' The summary box depends on the service message and the charge. Mensagem 'NADA
                ' CONSTA' gives the nothing-found box. Otherwise a charge above 0 gives the
                ' restrictions box with TotalOcorrencias, and a charge of 0 or less gives the
                ' insufficient-balance box with the service message. Example: balances 100 then
                ' 100 give 0, so the third box appears. Format 'Standard' shows two decimals with
                ' group separators.
                If Resultado_Consulta_Serasa.Mensagem = "NADA CONSTA" Then
                    MsgBox("NENHUMA RESTRIÇÃO LOCALIZADA PARA ENTIDADE ATUAL!" & vbNewLine & vbNewLine & "Taxa Cobrança Serasa: " & Format(CDbl(Lacuna), "Standard"), MsgBoxStyle.Information, My.Application.Info.Title)
                Else
                    If CDbl(Lacuna) > 0 Then
                        MsgBox("EXISTEM RESTRIÇÕES PARA ENTIDADE ATUAL!" & vbNewLine & "TOTAL DE RESTRIÇÕES: " & Resultado_Consulta_Serasa.TotalOcorrencias & vbNewLine & vbNewLine & "Taxa Cobrança Serasa: " & Format(CDbl(Lacuna), "Standard"), MsgBoxStyle.Information, My.Application.Info.Title)
                    Else
                        MsgBox("SALDO INSUFICIENTE PARA CONSULTA SERASA!" & vbNewLine & "Motivo: " & Resultado_Consulta_Serasa.Mensagem & vbNewLine & vbNewLine & "Taxa Cobrança Serasa: " & Format(CDbl(Lacuna), "Standard"), MsgBoxStyle.Information, My.Application.Info.Title)
                    End If
                End If

            End If

            ' Common exit for both branches: ends loading, sets the status bar to 'Pronto.' and
            ' puts focus back in the entity field when it is enabled, ready for another code.
            Call Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."
            If txt_Entidade.Enabled = True Then txt_Entidade.Focus()
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Called from Load, before Shown can trigger any binding. Hides the consultation-date columns,
    ''' sets header alignment on several columns, and turns AutoGenerateColumns off. With it off, a
    ''' DataSet bound later shows only the designer columns, and the source's own columns add none.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

            dgv_Pendencias_Financeiras.Columns("DS_PENDENCIA_FINANCEIRA_DT_CONSULTA").Visible = False
            dgv_Pendencias_Varejo.Columns("DS_PENDENCIAS_VAREJO_DT_CONSULTA").Visible = False
            dgv_Pendencias_Bacen.Columns("DS_PENDENCIAS_BACEN_DT_CONSULTA").Visible = False
            dgv_Pendencias_Alertas.Columns("DS_PENDENCIAS_ALERTA_DT_CONSULTA").Visible = False

            dgv_Pendencias_Financeiras.Columns("DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pendencias_Financeiras.Columns("DS_PENDENCIA_FINANCEIRA_VALOR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pendencias_Financeiras.Columns("DS_PENDENCIA_FINANCEIRA_CONTRATO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pendencias_Financeiras.Columns("DS_PENDENCIA_FINANCEIRA_ORIGEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pendencias_Financeiras.Columns("DS_PENDENCIA_FINANCEIRA_DT_CONSULTA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Pendencias_Varejo.Columns("DS_PENDENCIAS_VAREJO_DT_CONSULTA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            dgv_Pendencias_Bacen.Columns("DS_PENDENCIAS_BACEN_DT_CONSULTA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Pendencias_Alertas.Columns("DS_PENDENCIAS_ALERTA_DT_CONSULTA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Pendencias_Financeiras.AutoGenerateColumns = False
            dgv_Pendencias_Varejo.AutoGenerateColumns = False
            dgv_Pendencias_Bacen.AutoGenerateColumns = False
            dgv_Pendencias_Alertas.AutoGenerateColumns = False

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the status text to a formatting message and then back to 'Pronto.'; DoEvents
    ''' between the two lets the first text paint.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the form's shortcut keys, compared with Cd_Pesquisar, Cd_InfoTab and Cd_Sair, and
    ''' only when Shift is not held. e.Handled is set to False, so each key also keeps its normal
    ''' handling.
    ''' </summary>
    Private Sub frm_Consulta_Pendecias_Serasa_Financeiros_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                ' Validate runs pending Validating handlers first. A code just edited in
                ' txt_Entidade is therefore looked up and the labels filled before Get_Pedencias
                ' reads them.
                Me.Validate()
                Get_Pedencias()
            End If

            If e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "", "SEL_MATERIAIS_ESTOQUE_LOTES")
                Exit Sub
            End If

            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Passes every key press on the form, with its event arguments, to Enter_Tab.
    ''' </summary>
    Private Sub frm_Consulta_Pendecias_Serasa_Financeiros_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the menu bar tips, the grid column setup, the images and the form settings, in that
    ''' order. Column setup happens here so it is in place before Shown can start a query. Form
    ''' settings are applied again in Shown.
    ''' </summary>
    Private Sub frm_Consulta_Pendecias_Serasa_Financeiros_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Call Dicas_BarraMenu(Me, Me.nav_Bar)
            Call Alinha_Header()
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' When frm_Nome is 'frm_Clientes', copies the code, name and CNPJ from that form's controls.
    ''' If the code is numeric it then runs Get_Pedencias at once, so opening from the client screen
    ''' goes straight to the history prompt or the paid-query confirmation. Any other frm_Nome
    ''' leaves the fields as they are.
    ''' </summary>
    Private Sub frm_Consulta_Pendecias_Serasa_Financeiros_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Configuracoes_Formulario(Me)

            Select Case Variaveis.frm_Nome
                Case "frm_Clientes"
                    txt_Entidade.Text = frm_Clientes.lbl_Cod.Text
                    lbl_Entidade.Text = frm_Clientes.txt_Entidade.Text
                    lbl_NrCPFCNPJ.Text = frm_Clientes.txt_NrCNPJ.Text
            End Select

            If IsNumeric(txt_Entidade.Text) Then
                Call Get_Pedencias()
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the click into the search key through SendKeys, using the key name from
    ''' Busca_Descricao_Tecla. The click therefore follows the same KeyDown path as pressing the
    ''' key, Validate included.
    ''' </summary>
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same key replay as the search button, using the exit key, which closes the form in the
    ''' KeyDown handler.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the clearing to Type_Cast, which receives the whole form.
    ''' </summary>
    Private Sub btn_Limpar_Click(sender As Object, e As EventArgs) Handles btn_Limpar.Click
        Try
            Call Type_Cast(Me)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' On entering the field, ComFocus gets the field and the hint text 'Código da Entidade.'; on
    ''' leaving, SemFocus gets the field.
    ''' </summary>
    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        Call ComFocus(Me.txt_Entidade, "Código da Entidade.")
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        Call SemFocus(Me.txt_Entidade)
    End Sub

    ''' <summary>
    ''' Each typed character is swapped for what Letras returns for it before the box receives it.
    ''' </summary>
    Private Sub txt_Entidade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Entidade.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            ' The field-search key opens the same entity search as the button next to the field.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Entidade_Click(sender, e)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the typed value as an entity code or as a cleaned CPF/CNPJ. A match rewrites the
    ''' field to the entity code and fills the name, credit-limit text and document label; no match
    ''' cancels leaving the field. Non-empty text that is not numeric opens the entity search window
    ''' instead.
    ''' </summary>
    Private Sub txt_Entidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try
            ' Text equal to txt_DescCampo skips the whole lookup.
            If txt_Entidade.Text = txt_DescCampo Then Exit Sub
            '-----------------------------------------------------------------------------------
            ' VERIFICA SE EXISTE A ENTIDADE BUSCADA 
            '-----------------------------------------------------------------------------------
            If IsNumeric(txt_Entidade.Text) = True Then
                '-----------------------------------------------------------------------------------
                ' INICIA PESQUISA DOS DADOS DA ENTIDADE
                '-----------------------------------------------------------------------------------
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()

                Dim TbEntidade As New ADODB.Recordset

                With TbEntidade
                    .ActiveConnection = CnBanco
                    ' CursorLocation 3 is ADO's client-side cursor, which makes RecordCount return
                    ' the real row count tested below.
                    .CursorLocation = 3
                End With

                ' Matching either CD_ENTIDADE or the value DBO.LIMPAR_CNPJ_ALFANUMERICO returns
                ' for NR_CPFCNPJ lets the same field accept a document number typed as digits. If
                ' several rows match, the fields are read from the current record, the first one
                ' returned.
                Dim sql As String = "SELECT CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, VL_LIMITE" &
                                    " FROM DBO.SEL_ENTIDADES" &
                                    " WHERE (CD_ENTIDADE = " & txt_Entidade.Text & " OR" &
                                    " DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & txt_Entidade.Text & "')"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbEntidade, sql)

                sql = String.Empty
                '-----------------------------------------------------------------------------------
                ' VERIFICA SE HOUVE RETORNO
                '-----------------------------------------------------------------------------------

                Try
                    If TbEntidade.RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nenhuma Entidade com este Código.")
                        e.Cancel = True
                    Else
                        ' The field is overwritten with the found CD_ENTIDADE, so a typed document
                        ' number becomes the code that Get_Pedencias and the history tables use.
                        ' The credit-limit text is added after the name, and the error mark is
                        ' cleared.
                        txt_Entidade.Text = TbEntidade("CD_ENTIDADE").Value
                        lbl_Entidade.Text = TbEntidade("DS_ENTIDADE").Value
                        lbl_NrCPFCNPJ.Text = TbEntidade("NR_CPFCNPJ").Value
                        lbl_Entidade.Text = lbl_Entidade.Text & Get_Limite_Credito_Extenso(txt_Entidade.Text)

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                    End If
                Finally
                    ' Finally closes the recordset even when reading a field throws; the outer
                    ' Catch then reports the error.
                    TbEntidade.Close()
                End Try
                TbEntidade = Nothing
            Else
                '-----------------------------------------------------------------------------------------------------------------
                ' CENTRALIZA JANELA DE PESQUISA
                '-----------------------------------------------------------------------------------------------------------------
                If txt_Entidade.Text <> "" Then
                    ' frm_Nome is set to this form's name before the search window opens. When it
                    ' returns, a field that is still not numeric means nothing was picked, so the
                    ' name label and the error mark are cleared.
                    frm_Nome = Me.Name

                    Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

                    If IsNumeric(txt_Entidade.Text) = False Then
                        txt_Entidade.Text = ""
                        lbl_Entidade.Text = ""
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                    Else
                        lbl_Entidade.Text = lbl_Entidade.Text & Get_Limite_Credito_Extenso(txt_Entidade.Text)
                    End If
                Else
                    ' An empty field is accepted with no error and only clears the name label.
                    lbl_Entidade.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                End If
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the entity search centred with 'frm_Clientes', then adds the credit-limit text for
    ''' whatever code is now in the field to the end of lbl_Entidade.
    ''' </summary>
    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        Try
            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

            lbl_Entidade.Text = lbl_Entidade.Text & Get_Limite_Credito_Extenso(txt_Entidade.Text)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
