Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates
Imports Pririro.Fiscal
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Text
Imports System.IO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Servicos

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the pending Z-reductions for the current printer first. Sending happens only when
    ''' EnviarFisco is set, and executarValidacao is passed through unchanged.
    ''' </summary>
    Private Sub GerarReducaoZ(EnviarFisco As Boolean, ReducaoZPendente As Boolean, executarValidacao As Boolean)

        Dim reducao As New ReducaoZ(CInt(Cd_Impressora), Codigo_Modelo_Impressora, ReducaoZPendente)
        reducao.ProcessarReducoes()

        If (EnviarFisco) Then
            EnviarReducaoZFisco(executarValidacao)
        End If

    End Sub

    ''' <summary>
    ''' Recalculates stock for every item of the sale whose code is shown in st_PDV. The status
    ''' label text is used as the sale code in both the query and the procedure calls.
    ''' </summary>
    Private Sub Atualizar_Estoque()

        Try

            Dim Sql As String = String.Empty
            Dim Rst As New ADODB.Recordset

            With Rst


                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount return the real row count instead of -1,
                ' so the check below can rely on it.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT DBO.TBL_PDV.CD_PDV, DBO.TBL_PDV_ITENS.CD_ID, DBO.TBL_PDV_ITENS.CD_LOTE, DBO.TBL_PDV.DT_LANCAMENTO, " &
                                  "DBO.TBL_PDV.CD_FILIAL, DBO.TBL_PDV.CD_EMPRESA, DBO.TBL_PDV_ITENS.CD_MATERIAL " &
                      "FROM DBO.TBL_PDV INNER JOIN DBO.TBL_PDV_ITENS " &
                                  "ON DBO.TBL_PDV.CD_PDV = DBO.TBL_PDV_ITENS.CD_PDV " &
                                  "WHERE(DBO.TBL_PDV.CD_PDV = " & st_PDV.Text & ")"

                ' Retries the open for as long as Get_DeadLock returns True. The loop ends on a
                ' successful open or when Get_DeadLock returns False.
                Do While True

                    Try

                        .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do

                    Catch ex As Exception

                        ' If the open gave up here, the recordset stays closed, so the next read
                        ' of RecordCount fails and ends in the outer Catch.
                        If (Procedures.Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message) = False) Then
                            Exit Do
                        End If

                    End Try

                Loop

                Sql = String.Empty

                If .RecordCount > 0 Then

                    Do Until .EOF

                        st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE."

                        ' Arguments in order are company, 44 as given, sale code, item id, launch
                        ' date as six digits yyMMdd, branch and material. 44 is passed as a fixed
                        ' value.
                        Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("PROCEDURE_CALCULA_ESTOQUE " & .Fields.Item("CD_EMPRESA").Value & ", 44," & st_PDV.Text & ", " & .Fields.Item("CD_ID").Value & ", '" & Format(.Fields.Item("DT_LANCAMENTO").Value, "yyMMdd") & "', " & .Fields.Item("CD_FILIAL").Value & ", " & Rst.Fields.Item("CD_MATERIAL").Value)

                        ' A null or non-numeric lot makes IsNumeric return False, so lot stock is
                        ' recalculated only for items that carry a lot number.
                        If IsNumeric(.Fields.Item("CD_LOTE").Value) Then

                            st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE - LOTE."

                            Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CALCULA_ESTOQUE_LOTES " & .Fields.Item("CD_LOTE").Value & ", " & Rst.Fields.Item("CD_MATERIAL").Value)

                        End If

                        .MoveNext()

                    Loop

                End If

                .Close()

            End With

            Rst = Nothing
            Sql = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try

    End Sub

    Private Sub mnu_Cadastros_WebServices_Estoque_RZ_Click(sender As Object, e As EventArgs) Handles mnu_Cadastros_WebServices_Estoque_RZ.Click
        Try

            If Get_Cupom_Aberto(True) = False Then
                Call Centra_Detalhamento_Sem_Maximizar(frm_Fisco_WebServices, 1)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Fiscal_Envio_FISCO_REDUCAOZ_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_Envio_FISCO_REDUCAOZ.Click
        EnviarReducaoZFisco(True)
    End Sub


    ''' <summary>
    ''' Sends pending Z-reductions for this ECF serial to the tax authority. With lancamento 0 every
    ''' pending closing is processed and an empty string is returned. With lancamento above 0 only
    ''' that closing is processed and the transmission result is returned. If an exception occurs,
    ''' it is reported and the function returns Nothing.
    ''' </summary>
    Function EnviarReducaoZFisco(ByVal executarValidacao As Boolean, Optional lancamento As Integer = 0) As String

        Try

            ' The state check compares the status label text exactly with "SC". When either
            ' condition fails, nothing is queried or sent.
            If (Not st_UF.Text = "SC") OrElse Not VerificarCNAE() Then
                Return String.Empty
            End If

            Dim conexaoPaf As jalneMex.Conexao = ArquivosConexao()

            Dim dadosCredenciamentoPAF As New jalneMex.DadosCredenciamentoPAF
            DadosCredenciamento(dadosCredenciamentoPAF)

            Dim sucesso = True
            Dim retorno = ""


            ' Rows are late-bound objects, so the member names used below must match the columns
            ' selected in RetornarSqlPesquisaReducaoZ.
            Dim empresas As List(Of Object) = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaReducaoZ(lancamento))

            If empresas.Any Then
                Dim colecaoCertificado As X509Certificate2Collection
                colecaoCertificado = New X509Certificate2Collection
                ' The single certificate from ObterCertificado is used for the status query, file
                ' generation and transmission.
                colecaoCertificado.Add(ObterCertificado)
                Dim geradorRZ As New jalneMex.Estoque_RZ(conexaoPaf, dadosCredenciamentoPAF, Variaveis.Ds_Nome_Certificado)

                For Each item In empresas

                    ' DateTime.Parse uses the current culture, so DT_MOVIMENTO has to come back in
                    ' a format that culture can read.
                    Dim dt_movDateTime As DateTime = DateTime.Parse(item.DT_MOVIMENTO)

                    ' Creates one folder per user, printer and closing. For example, user 3,
                    ' printer 2 and closing 15 give "...\Geradas\3_2_15".
                    Dim CaminhoArquivo As String = String.Format("C:\nMivorioEmp\PafEcf\ReducaoZ\Geradas\{0}_{1}_{2}", Variaveis.Codigo_Usuario, jalneMex.Variaveis.Codigo_Impressora, item.CD_LANCAMENTO)

                    ' The folders by the system's separator, where the files written in them by their
                    ' Windows paths are (Mono's CreateDirectory takes a backslash as part of the name).
                    If Directory.Exists(CaminhoArquivo.Replace("\", IO.Path.DirectorySeparatorChar)) = False Then
                        Directory.CreateDirectory(CaminhoArquivo.Replace("\", IO.Path.DirectorySeparatorChar))
                    End If

                    Dim CaminhoArquivoGerar As String = String.Format("{0}\Reducao Z {1}", CaminhoArquivo, dt_movDateTime.ToString("ddMMyyyy"))

                    ' The day folder is deleted and recreated so each generation starts empty and
                    ' files from an earlier attempt are not sent again.
                    If Directory.Exists(CaminhoArquivoGerar.Replace("\", IO.Path.DirectorySeparatorChar)) = True Then
                        Directory.Delete(CaminhoArquivoGerar.Replace("\", IO.Path.DirectorySeparatorChar), True)
                    End If

                    Directory.CreateDirectory(CaminhoArquivoGerar.Replace("\", IO.Path.DirectorySeparatorChar))

                    Dim validarEnvio = False
                    retorno = ""

                    ' The web service is only queried when a previous attempt left a status other
                    ' than 1 and a receipt. An answer of "1" marks the closing as already
                    ' accepted, so it is not generated or transmitted again.
                    If (Not IsDBNull(item.CD_STATUS_TRANSMISSAO) AndAlso item.CD_STATUS_TRANSMISSAO <> 1) AndAlso Not item.DS_RECIBO Is Nothing Then
                        validarEnvio = geradorRZ.consultarWsPafEstoque(item.DS_RECIBO, CInt(item.CD_LANCAMENTO), True, 1, colecaoCertificado) = "1"
                    End If

                    If Not validarEnvio Then
                        geradorRZ.GerarArquivoReducaoZ(CInt(item.CD_LANCAMENTO), colecaoCertificado, CaminhoArquivoGerar)
                        retorno = geradorRZ.Transmitir(CInt(item.CD_LANCAMENTO), CaminhoArquivoGerar, AmbientePaf.GetHashCode, colecaoCertificado)
                    End If


                    ' The success message is shown only in batch mode. A caller passing a single
                    ' lancamento receives the result as the return value instead.
                    If retorno = "1" AndAlso lancamento = 0 Then
                        sucesso = False
                        MsgBox(String.Format("Arquivo ""Reducao Z {0}.xml"" transmitido com sucesso!", dt_movDateTime.ToString("ddMMyyyy")), MsgBoxStyle.Information, "Mivorio Sistemas")
                    End If

                Next

            End If

            ' The status bar is reset to ready whether or not anything was sent.
            st_Status.Text = "PRONTO."
            lbl_Produto.Text = "PDV LIVRE"

            ' Counts the closings for this printer that are still not transmitted, across all
            ' dates.
            Dim qtdeReducaoZNaoTransmitida = retornarValorConsulta(Of Integer)("SELECT count(*) FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = " + CStr(jalneMex.Variaveis.Codigo_Impressora) + " AND X_TRANSMITIDA <> 1", 0, False)
            If qtdeReducaoZNaoTransmitida >= 99999 Then
                If sucesso Then
                    Call desabilitarFuncoesPdv()
                End If
            End If

            If lancamento > 0 Then
                Return retorno
            End If

            Return String.Empty

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the company's CNAE is in the list that requires transmission. Dashes and
    ''' slashes are removed before the comparison, so "4711-3/01" is compared as "4711301". A null
    ''' CNAE or an exception returns False, and EnviarReducaoZFisco then sends nothing.
    ''' </summary>
    Function VerificarCNAE() As Boolean

        Try

            Dim cnaeEmpresa = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(RetornarPesquisaCNAEEmpresa())
            If Not IsNothing(cnaeEmpresa) AndAlso Funcoes.Contains(cnaeEmpresa.Replace("-", "").Replace("/", ""), RetornarCNAEsObrigatoriosTransmissao().ToArray()) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Function

    Function RetornarPesquisaCNAEEmpresa() As String

        Dim sql As New StringBuilder()
        sql.AppendLine("SELECT ISNULL(NR_CNAE, '') AS NR_CNAE")
        sql.AppendLine("FROM TBL_EMPRESAS")
        sql.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS.CD_ENTIDADE")
        sql.AppendLine("INNER JOIN TBL_ATIVIDADE_FEDERAL ON TBL_ATIVIDADE_FEDERAL.CD_ATIVIDADE_FEDERAL = TBL_ENTIDADES.CD_ATIVIDADE_FEDERAL")
        sql.AppendLine($"WHERE TBL_EMPRESAS.CD_EMPRESA = {Variaveis.Codigo_Empresa}")

        Return sql.ToString()

    End Function

    ''' <summary>
    ''' The list grows as each cutoff on the local machine date passes. If an exception occurs, it
    ''' is reported and the function returns Nothing. The ToArray call in VerificarCNAE then throws,
    ''' and that function returns False.
    ''' </summary>
    Private Function RetornarCNAEsObrigatoriosTransmissao() As List(Of String)

        Try

            Dim cnaes As New List(Of String)

            If DateTime.Now.Date >= New DateTime(2018, 1, 8) Then
                cnaes.Add("4731800") 'COMERCIO VAREJISTA DE COMBUSTIVEIS PARA VEICULOS AUTOMOTORES
            End If

            If DateTime.Now.Date >= New DateTime(2018, 3, 1) Then
                cnaes.Add("4713001") 'LOJAS DE DEPARTAMENTOS OU MAGAZINES, EXCETO LOJAS FRANCAS (DUTY FREE)
                cnaes.Add("4713004") 'LOJAS FRANCAS (DUTY FREE) DE AEROPORTOS INTERNACIONAIS
            End If

            If DateTime.Now.Date >= New DateTime(2018, 6, 1) Then
                cnaes.Add("4711301") 'COMERCIO VAREJISTA DE MERCADORIAS EM GERAL, COM PREDOMINANCIA DE ALIMENTOS
                cnaes.Add("4711302") 'COMERCIO VAREJISTA DE MERCADORIAS EM GERAL, SEM PREDOMINANCIA DE ALIMENTOS
            End If

            If DateTime.Now.Date >= New DateTime(2019, 9, 1) Then
                cnaes.Add("4771701") 'COMERCIO VAREJISTA DE PRODUTOS FARMACEUTICOS, SEM MANIPULACAO DE FORMULAS
                cnaes.Add("4771703") 'COMERCIO VAREJISTA DE PRODUTOS FARMACEUTICOS HOMEOPATICOS
                cnaes.Add("4772500") 'COMERCIO VAREJISTA DE COSMETICOS, PRODUTOS DE PERFUMARIA E DE HIGIENE PESSOAL
                cnaes.Add("4711301") 'COMERCIO VAREJISTA DE MERCADORIAS EM GERAL, COM PREDOMINANCIA DE ALIMENTOS
                cnaes.Add("4711302") 'COMERCIO VAREJISTA DE MERCADORIAS EM GERAL, SEM PREDOMINANCIA DE ALIMENTOS
                cnaes.Add("4713001") 'LOJAS DE DEPARTAMENTOS OU MAGAZINES, EXCETO LOJAS FRANCAS
                cnaes.Add("4713004") 'LOJAS FRANCAS (DUTY FREE) DE AEROPORTOS INTERNACIONAIS
                cnaes.Add("4731800") 'COMERCIO VAREJISTA DE COMBUSTIVEIS PARA VEICULOS AUTOMOTORES
            End If

            If DateTime.Now.Date >= New DateTime(2020, 1, 15) Then
                cnaes.Add("4741500") 'COMERCIO VAREJISTA DE TINTAS E MATERIAIS PARA PINTURA
                cnaes.Add("4742300") 'COMERCIO VAREJISTA DE MATERIAL ELETRICO
                cnaes.Add("4744099") 'COMERCIO VAREJISTA DE MATERIAIS DE CONSTRUCAO EM GERAL
            End If

            If DateTime.Now.Date >= New DateTime(2020, 3, 1) Then
                cnaes.Add("5611201") 'RESTAURANTES E SIMILARES
                cnaes.Add("5611203") 'LANCHONETES, CASAS DE CHA, DE SUCOS E SIMILARES
                cnaes.Add("5611204") 'BARES E OUTROS ESTABELECIMENTOS ESPECIALIZADOS 
                cnaes.Add("5611205") 'CONCESSIONARIAS DE ALIMENTACAO PREPARADA EM UNIDADES MOVEIS, INCLUINDO CARROS DE FEIRA
            End If

            If DateTime.Now.Date >= New DateTime(2020, 6, 1) Then
                cnaes.Add("2950600") 'FABRICACAO DE VEICULOS AUTOMOTORES, REBOQUES E CARROCERIAS
                cnaes.Add("4511101") 'COMERCIO A VAREJO DE AUTOMOVEIS, CAMIONETAS E UTILITARIOS
                cnaes.Add("4520001") 'SERVICOS DE MANUTENCAO E REPARACAO MECANICA DE VEICULOS AUTOMOTORES
                cnaes.Add("4520002") 'SERVICOS DE LANTERNAGEM OU FUNILARIA E PINTURA DE VEICULOS AUTOMOTORES
                cnaes.Add("4520003") 'SERVICOS DE MANUTENCAO E REPARACAO ELETRICA DE VEICULOS AUTOMOTORES
                cnaes.Add("4520004") 'SERVICOS DE ALINHAMENTO E BALANCEAMENTO DE VEICULOS AUTOMOTORES
                cnaes.Add("4520005") 'SERVICOS DE LAVAGEM, LUBRIFICACAO E POLIMENTO DE VEICULOS AUTOMOTORES
                cnaes.Add("4520007") 'SERVICOS DE BORRACHARIA PARA VEICULOS AUTOMOTORES
                cnaes.Add("4530701") 'COMERCIO A VAREJO DE PECAS E ACESSORIOS NOVOS PARA VEICULOS AUTOMOTORES
                cnaes.Add("4530701") 'COMERCIO A VAREJO DE PECAS E ACESSORIOS USADOS PARA VEICULOS AUTOMOTORES
                cnaes.Add("4530703") 'COMERCIO A VAREJO DE PNEUMATICOS E CAMARAS-DE-AR
                cnaes.Add("4530705") 'COMERCIO POR ATACADO DE PECAS E ACESSORIOS PARA VEICULOS AUTOMOTORES
                cnaes.Add("4541203") 'COMERCIO A VAREJO DE MOTOCICLETAS E MOTONETAS
                cnaes.Add("4541206") 'COMERCIO A VAREJO DE PECAS E ACESSORIOS PARA MOTOCICLETAS E MOTONETAS
                cnaes.Add("4543900") 'COMERCIO POR ATACADO DE MOTOCICLETAS E MOTONETAS, PECAS E ACESSORIOS
            End If

            If DateTime.Now.Date >= New DateTime(2021, 4, 1) Then
                cnaes.Add("4724500") ' COMERCIO VAREJISTA DE MATERIAIS DE CONSTRUCAO
            End If

            If DateTime.Now.Date >= New DateTime(2022, 1, 1) Then
                cnaes.Add("4721102") 'PADARIA
                cnaes.Add("4721103") 'PADARIA E CONFEITARIA COM PREDOMINANCIA DE PRODUCAO PROPRIA
                cnaes.Add("4721104") 'PADARIA E CONFEITARIA COM PREDOMINANCIA DE REVENDA
                cnaes.Add("4722901") 'COMERCIO VAREJISTA DE CARNES - ACOUGUES
                cnaes.Add("4722901") 'COMERCIO VAREJISTA DE CARNES - ACOUGUES
                cnaes.Add("4722902") 'PEIXARIA
                cnaes.Add("4723700") 'COMERCIO VAREJISTA DE BEBIDAS
                cnaes.Add("4724500") 'COMERCIO VAREJISTA DE MATERIAIS DE CONSTRUCAO
                cnaes.Add("4729601") 'ESTABELECIMENTOS E ORGANIZACOES DE APOIO E TURISMO
                cnaes.Add("4729602") 'PONTOS DE VENDAS FIXOS
                cnaes.Add("4729699") 'COMERCIO A VAREJO DE OUTROS PRODUTOS ALIMENTICIOS N.E.
                cnaes.Add("4744001") 'COMERCIO A VAREJO DE FERRAGENS
                cnaes.Add("4744002") 'COMERCIO A VAREJO DE MADEIRA E ARTEFATOS
                cnaes.Add("4744003") 'COMERCIO A VAREJO DE MATERIAL HIDRAULICO
                cnaes.Add("4744005") 'COMERCIO A VAREJO DE VIDROS
                cnaes.Add("4751201") 'COMERCIO A VAREJO DE EQUIPAMENTOS DE INFORMATICA
                cnaes.Add("4752100") 'COMERCIO A VAREJO DE EQUIPAMENTOS E MATERIAIS DE TELEFONIA E COMUNICACAO
                cnaes.Add("4753900") 'COMERCIO A VAREJO DE APARELHOS ELETRODOMESTICOS E EQUIPAMENTOS DE AUDIO E VIDEO
                cnaes.Add("4754701") 'COMERCIO A VAREJO DE MOVEIS
                cnaes.Add("4754702") 'COMERCIO A VAREJO DE ARTIGOS DE COLCHOARIA
                cnaes.Add("4754703") 'COMERCIO A VAREJO DE ARTIGOS DE ILUMINACAO
                cnaes.Add("4755501") 'COMERCIO A VAREJO DE TECIDOS
                cnaes.Add("4755502") 'COMERCIO A VAREJO DE ARTIGOS DE ARMARINHO E CONFECCOES
                cnaes.Add("4755502") 'COMERCIO A VAREJO DE ARTIGOS DE ARMARINHO E CONFECCOES
                cnaes.Add("4755503") 'COMERCIO A VAREJO DE PRODUTOS NOVOS NAO ESPECIFICADOS ANTERIORMENTE
                cnaes.Add("4756300") 'COMERCIO A VAREJO DE MATERIAL MUSICA
                cnaes.Add("4757100") 'COMERCIO A VAREJO DE MATERIAL ELETRICO
                cnaes.Add("4759801") 'COMERCIO A VAREJO DE ANTIGUIDADES
                cnaes.Add("4759899") 'COMERCIO A VAREJO DE OUTROS PRODUTOS NOVOS NAO ESPECIFICADOS ANTERIORMENTE
                cnaes.Add("4761001") 'COMERCIO A VAREJO DE LIVROS
                cnaes.Add("4761002") 'COMERCIO A VAREJO DE JORNAIS E REVISTAS
                cnaes.Add("4761003") 'COMERCIO A VAREJO DE ARTIGOS DE ESCRITORIO E DE PAPELARIA
                cnaes.Add("4762800") 'COMERCIO A VAREJO DE DISCOS, CDS, DVDS, FITAS E DEMAIS PRODUTOS FONOGRAFICOS
                cnaes.Add("4762800") 'COMERCIO A VAREJO DE BRINQUEDOS E ARTIGOS RECREATIVOS
                cnaes.Add("4763601") 'COMERCIO A VAREJO DE CAMPNG
                cnaes.Add("4763602") 'COMERCIO A VAREJO DE ARTIGOS DE PESCA
                cnaes.Add("4763603") 'COMERCIO A VAREJO DE BICICLETAS
                cnaes.Add("4763604") 'COMERCIO A VAREJO DE ARTIGOS DE CACA, TIRO E PESCA
                cnaes.Add("4763605") 'COMERCIO A VAREJO DE ARMAS E MUNICOES
                cnaes.Add("4771702") 'COMERCIO VAREJISTA DE PRODUTOS FARMACEUTICOS MANIPULACAO
                cnaes.Add("4771704") 'COMERCIO VAREJISTA DE MEDICAMENTOS VETERINARIOS
                cnaes.Add("4773300") 'COMERCIO VAREJISTA DE ARTIGOS MEDICOS E ORTOPEDICOS
                cnaes.Add("4774100") 'COMERCIO VAREJISTA DE ARTIGOS DE OTICA
                cnaes.Add("4781400") 'COMERCIO VAREJISTA DE ARTIGOS DO VESTUARIO E ACESSORIOS
                cnaes.Add("4782201") 'COMERCIO VAREJISTA DE CALCADOS
                cnaes.Add("4782202") 'COMERCIO VAREJISTA DE ARTIGOS DE VIAGEM
                cnaes.Add("4783101") 'COMERCIO VAREJISTA DE ARTIGOS DE RELOJOARIA
                cnaes.Add("4783102") 'COMERCIO VAREJISTA DE ARTIGOS DE JOALHERIA
                cnaes.Add("4789001") 'COMERCIO VAREJISTA DE SUVENIRES, BIJUTERIAS E ARTESANATOS
                cnaes.Add("4789007") 'COMERCIO VAREJISTA DE ANTIGUIDADES
            End If

            If DateTime.Now.Date >= New DateTime(2022, 2, 1) Then
                ' From this last cutoff the hard-coded entries above are discarded, and every CNAE
                ' in TBL_ATIVIDADE_FEDERAL counts as required.
                cnaes.Clear()

                Dim cnaesAtivos = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of String)(RetornarPesquisaTodosCNAEs())
                For Each item In cnaesAtivos
                    ' Normalised the same way as the company CNAE in VerificarCNAE, so both sides
                    ' are compared without dashes and slashes.
                    cnaes.Add(item.ToString.Replace("-", "").Replace("/", ""))
                Next
            End If

            Return cnaes

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Function

    Function RetornarPesquisaTodosCNAEs() As String

        Dim sql As New StringBuilder()
        sql.AppendLine("SELECT ISNULL(NR_CNAE, '') AS NR_CNAE FROM TBL_ATIVIDADE_FEDERAL")
        sql.AppendLine(" ")

        Return sql.ToString()

    End Function

    ''' <summary>
    ''' Lists the closings for this ECF serial that are not yet transmitted, newest DT_REDUCAO
    ''' first. lancamento is compared late-bound, and a value of 0 or less leaves the closing filter
    ''' off.
    ''' </summary>
    Function RetornarSqlPesquisaReducaoZ(lancamento As Object) As String

        Dim sql As New StringBuilder()
        sql.AppendLine("SELECT CD_LANCAMENTO, ")
        sql.AppendLine("       DT_MOVIMENTO, ")
        sql.AppendLine("       CD_STATUS_TRANSMISSAO, ")
        sql.AppendLine("       DS_RECIBO ")
        sql.AppendLine("FROM   DBO.TBL_PDV_REDUCAO_Z ")
        sql.AppendLine("INNER JOIN TBL_PDV_IMPRESSORAS ON TBL_PDV_IMPRESSORAS.CD_IMPRESSORA = TBL_PDV_REDUCAO_Z.CD_IMPRESSORA")
        ' Single quotes in the serial are doubled so the value stays inside the SQL string
        ' literal.
        sql.AppendLine($"WHERE TBL_PDV_IMPRESSORAS.NR_SERIE = '{Replace(Variaveis.Nr_Fabricacao_ECF, "'", "''")}' ")
        sql.AppendLine("       AND X_TRANSMITIDA <> 1 ")
        sql.AppendLine($"       {If((lancamento > 0), $"AND CD_LANCAMENTO = {lancamento}", "")}")
        sql.AppendLine("ORDER  BY DT_REDUCAO_Z DESC ")

        Return sql.ToString()

    End Function

    ''' <summary>
    ''' Fills the developer identity and the credential number for the state shown in st_UF. The
    ''' version comes from VersaoPaf.
    ''' </summary>
    Private Sub DadosCredenciamento(ByRef DadosCredenciamentoPAF As jalneMex.DadosCredenciamentoPAF)

        Dim Ds_Credenciamento As String = Nothing

        DadosCredenciamentoPAF.CNPJDesenvolvedor = "11222333000181"
        DadosCredenciamentoPAF.NomeComercial = "MIVORIO EMPRESARIAL PDV"
        DadosCredenciamentoPAF.NomeEmpresaDesenvolvedor = "MIVORIO SISTEMAS LTDA"

        Ds_Credenciamento = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_CREDENCIAMENTO", "SEL_PDV_PAF_ECF_CREDENCIAMENTO_UF", "DS_UF = '" & Replace(st_UF.Text, "'", "''") & "'", "", "", False)

        ' Se estiver em branco. Preencher com o Nro de SC
        ' OBS.: VALIDO PARA AMBIENTE DE TESTES
        If String.IsNullOrWhiteSpace(Ds_Credenciamento) Then
            DadosCredenciamentoPAF.NumeroCredenciamento = "000000000000"
        Else
            DadosCredenciamentoPAF.NumeroCredenciamento = Ds_Credenciamento
        End If

        DadosCredenciamentoPAF.Versao = VersaoPaf

    End Sub

    ''' <summary>
    ''' Passes the form's session values, status label, controls and database connection to the file
    ''' library so it can work against this form. The date fields are the current time converted to
    ''' strings with the current culture.
    ''' </summary>
    Private Function ArquivosConexao() As jalneMex.Conexao
        Dim retorno As New jalneMex.Conexao

        retorno.X_PDV_Principal = True

        retorno.Ds_Usuario = st_Usuario.Text
        retorno.Ds_Periodo = st_Periodo.Text
        retorno.Ds_UF = st_UF.Text

        retorno.st_Status_Principal = st_Status

        retorno.Tag_Exportacao = ""

        retorno.frm_Pai_Principal = Me

        retorno.CnBanco_Principal = ConexaoBd.CnBanco

        retorno.Codigo_Empresa_Principal = Codigo_Empresa
        retorno.Codigo_Filial_Principal = Codigo_Filial
        retorno.Codigo_Usuario_Principal = Codigo_Usuario

        retorno.ErrorProvider_Principal = ErrorProvider
        retorno.img_Menus_Principal = img_Menus
        retorno.sta_Menu_Principal = sta_Menu

        retorno.Loading_Principal = frm_Aguarde_Processamento.Loading

        'Caminhos de Arquivos...
        retorno.Ds_Caminho_Arquivo_Principal = My.Application.Info.DirectoryPath & "\PafEcf\"
        ' The file name is the value of Ds_Laudo with ".txt" appended.
        retorno.Ds_Nome_Arquivo_Principal = Ds_Laudo & ".txt"

        retorno.Dt_Inventario_Principal = CStr(System.DateTime.Now)
        retorno.Dt_Inicial_Principal = CStr(System.DateTime.Now)
        retorno.Dt_Final_Principal = CStr(System.DateTime.Now)

        retorno.Codigo_Impressora_Principal = Cd_Impressora

        retorno.X_PDV_Principal = True

        Return retorno

    End Function

    Private Sub mnu_Fiscal_EspelhoMFD_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_EspelhoMFD.Click

        ' This menu also requires VerificarReducaoZPendente() to return False. The other fiscal
        ' menus here check only Get_Cupom_Aberto(True).
        If Get_Cupom_Aberto(True) = False AndAlso VerificarReducaoZPendente() = False Then
            Call Centra_Pesquisa_Sem_Maximizar(frm_Espelho_MFD)
        End If

    End Sub

    Private Sub mnu_Fiscal_Arq_AC_1704_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_Arq_AC_1704.Click
        If Get_Cupom_Aberto(True) = False Then
            Call Centra_Pesquisa_Sem_Maximizar(frm_ArqAC_1704)
        End If
    End Sub

    Private Sub mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Click
        If Get_Cupom_Aberto(True) = False Then
            Call Centra_Pesquisa_Sem_Maximizar(frm_Vendas_Identificadas_CPF_CNPJ)
        End If
    End Sub

    ''' <summary>
    ''' Sends stock with arguments (True, 0, True). The 0 means no single launch is selected.
    ''' </summary>
    Private Sub mnu_Fiscal_Envio_FISCO_ESTOQUE_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_Envio_FISCO_ESTOQUE.Click
        EnviarEstoqueFisco(True, 0, True)
    End Sub

    ''' <summary>
    ''' Returns True when TBL_PDV_PAF_REQUISITO_LIX has untransmitted rows for the current company
    ''' and branch. A lancamento above 0 narrows the check to that CD_ID.
    ''' </summary>
    Private Function VarificarMovimentacaoEstoquePendente(lancamento As Integer) As Boolean

        Dim sql As New StringBuilder()
        sql.AppendLine("SELECT COUNT(*)")
        sql.AppendLine("FROM TBL_PDV_PAF_REQUISITO_LIX ")
        sql.AppendLine($"WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}")
        sql.AppendLine($"      AND CD_FILIAL = {Variaveis.Codigo_Filial}")
        sql.AppendLine("      AND X_TRANSMITIDO = 0")
        ' With lancamento 0 this appends an empty line, so all pending rows of the branch are
        ' counted.
        sql.AppendLine(If((lancamento > 0), $"      AND CD_ID = {lancamento}", ""))

        Dim Ds_Sql = sql.ToString

        Dim pendente = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(Ds_Sql)

        Return pendente > 0

    End Function

    ''' <summary>
    ''' Runs the same query against TBL_PDV_PAF_REQUISITO_LIX as
    ''' VarificarMovimentacaoEstoquePendente, with the same lancamento rule.
    ''' </summary>
    Private Function VarificarReducaoZPendente(lancamento As Integer) As Boolean

        Dim sql As New StringBuilder()
        sql.AppendLine("SELECT COUNT(*)")
        sql.AppendLine("FROM TBL_PDV_PAF_REQUISITO_LIX ")
        sql.AppendLine($"WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}")
        sql.AppendLine($"      AND CD_FILIAL = {Variaveis.Codigo_Filial}")
        sql.AppendLine("      AND X_TRANSMITIDO = 0")
        sql.AppendLine(If((lancamento > 0), $"      AND CD_ID = {lancamento}", ""))

        Dim Ds_Sql = sql.ToString

        Dim pendente = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(Ds_Sql)

        Return pendente > 0

    End Function

End Class
