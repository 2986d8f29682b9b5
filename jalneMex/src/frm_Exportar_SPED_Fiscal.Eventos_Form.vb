Imports System.Windows.Forms

' The handlers of this screen's form and fields, in the form of its sibling frm_Exportar_Sintegra.
Partial Public Class frm_Exportar_SPED_Fiscal

    ' The period end (or, with X_PDV, the one the host passed) that Sugestao_DataInventario
    ' derives the inventory date from.
    Private Dt_Inventario_Sugestao As String

    Private Sub frm_Exportar_SPED_Fiscal_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images.Item(7)
            btn_Executar.Image = img_Menus.Images.Item(20)
            btn_Sair.Image = img_Menus.Images.Item(9)

            Carrega_Configuracoes_Formulario(Me)

            txt_Caminho_Arquivo.Text = "C:\Exp"
            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial
            If IsNumeric(txt_Empresa.Text) Then
                lbl_Empresa.Text = Busca_Campo_Tabela(Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & txt_Empresa.Text, "")
                If IsNumeric(txt_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text, "")
                End If
            End If

            If X_PDV Then
                txt_DtInicial.Text = Dt_Inicial
                txt_DtFinal.Text = Dt_Final
            Else
                txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
                txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)
            End If

            cmb_Finalidade.SelectedIndex = 0
            cmb_MotivoApresentacaoInventario.SelectedIndex = 0
            cmb_Gerar_Inventario_Estoque_Terceiros.SelectedIndex = 0
            cmb_Gerar_Registro_Inventario.SelectedIndex = 0
            If IsDate(txt_DtFinal.Text) Then ValidarVersaoLayout(Year(CDate(txt_DtFinal.Text)))
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub TreeView_DoubleClick(sender As Object, e As EventArgs) Handles TreeView.DoubleClick
        If TreeView.SelectedNode Is Nothing Then Exit Sub

        If Mid(TreeView.SelectedNode.Text, 1, 16) = "Arquivo Gerado: " Then
            Dim arquivo As String = Split(TreeView.SelectedNode.Text, "Arquivo Gerado: ")(1)
            If System.IO.File.Exists(arquivo) Then
                System.Diagnostics.Process.Start(arquivo)
            End If
        End If
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            frm_Nome = Name
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If Trim(txt_DtInicial.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
            ElseIf Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                e.Cancel = True
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If Trim(txt_DtFinal.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
            ElseIf Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                e.Cancel = True
            Else
                ValidarVersaoLayout(Year(CDate(txt_DtFinal.Text)))
                Sugestao_DataInventario()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_Empresa_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa.GotFocus
        ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As EventArgs) Handles txt_Empresa.LostFocus
        SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Empresa.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Empresa_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Empresa_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_Empresa_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Empresa.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE (CD_EMPRESA = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_EMPRESA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Empresa.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                    e.Cancel = True
                Else
                    lbl_Empresa.Text = rs.Fields("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, txt_Empresa, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Empresa.Text = ""
                Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_Filial_GotFocus(sender As Object, e As EventArgs) Handles txt_Filial.GotFocus
        ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As EventArgs) Handles txt_Filial.LostFocus
        SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_Filial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Filial.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE (CD_FILIAL = ?) AND (CD_EMPRESA = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_FILIAL", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Filial.Text))
                cmd.Parameters.Append(cmd.CreateParameter("CD_EMPRESA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Empresa.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código.")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = rs.Fields("DS_FILIAL").Value
                    Provider_Erro(ErrorProvider, txt_Filial, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Filial.Text = ""
                Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub


    ''' <summary>
    ''' Writes the branch's SPED Fiscal (EFD ICMS/IPI) file for the period: block 0 (GeracaoBloco0),
    ''' H (GeracaoBlocoH), K (GeracaoBlocoK), 1 (GeracaoBloco1) and block 9 with the count of every
    ''' record written. With X_PDV the host's company, branch, period and file stand in for the
    ''' screen's, as in frm_Exportar_Sintegra.
    ''' </summary>
    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        TreeView.Nodes.Clear()

        Dim Arquivo_Executar As String = "SPED_Fiscal_" & lbl_Empresa.Text & "_Filial_" & txt_Filial.Text & ".txt"
        If X_PDV Then
            txt_Caminho_Arquivo.Text = Ds_Caminho_Arquivo
            txt_DtInicial.Text = Dt_Inicial
            txt_DtFinal.Text = Dt_Final
            txt_Empresa.Text = CStr(Codigo_Empresa)
            txt_Filial.Text = CStr(Codigo_Filial)
            Arquivo_Executar = Ds_Nome_Arquivo
        End If

        If Not IsDate(txt_DtInicial.Text) Then Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
        If Not IsDate(txt_DtFinal.Text) Then Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
        If Not IsNumeric(txt_Empresa.Text) Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        If Not IsNumeric(txt_Filial.Text) Then Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        If cmb_Gerar_Registro_Inventario.SelectedIndex = 1 AndAlso Not IsDate(txt_DtInventario.Text) Then
            Provider_Erro(ErrorProvider, txt_DtInventario, "A Data do Inventário é Obrigatória.")
        End If

        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Dim tbConfiguracoes As New ADODB.Recordset
        Try
            Dim Inicio As DateTime = Now
            Dim cmd As New ADODB.Command
            cmd.ActiveConnection = CnBanco
            cmd.CommandText = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_ABERTURA_ARQUIVO_DIGITAL WHERE (CD_FILIAL = ?) AND (CD_EMPRESA = ?)"
            cmd.Parameters.Append(cmd.CreateParameter("CD_FILIAL", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, CInt(txt_Filial.Text)))
            cmd.Parameters.Append(cmd.CreateParameter("CD_EMPRESA", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, CInt(txt_Empresa.Text)))
            tbConfiguracoes = cmd.Execute()

            If tbConfiguracoes.RecordCount = 0 Then
                MsgBox("Atenção! Filial não Configurada para Geração do SPED Fiscal.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If

            Call Loading_Inicia()

            Dim parametros As New ParametroPesquisa With {
                .DataInicio = CDate(txt_DtInicial.Text),
                .DataFinal = CDate(txt_DtFinal.Text),
                .CodigoEmpresa = CInt(txt_Empresa.Text),
                .CodigoFilial = CInt(txt_Filial.Text),
                .GerarRegistroInventario = cmb_Gerar_Registro_Inventario.SelectedIndex = 1,
                .GerarInventarioEstoqueTerceiros = cmb_Gerar_Inventario_Estoque_Terceiros.SelectedIndex = 1,
                .MotivoApresentacaoInventario = cmb_MotivoApresentacaoInventario.SelectedIndex + 1,
                .Finalidade = CType(Math.Max(cmb_Finalidade.SelectedIndex, 0), TipoDeclaracao),
                .VersaoLayout = CInt(Val(cmb_Versao_Layout.Text))}
            If parametros.GerarRegistroInventario Then parametros.DataInventario = CDate(txt_DtInventario.Text)
            ' Block 0's 0190 reads the inventory's units from this user's TMP_INVENTARIO, and block 0's
            ' 0200 and block K's K200 the stock staged for the period end in TMP_INVENTARIO_K200.
            If parametros.GerarRegistroInventario Then PopularTmpInventario()
            If CBool(tbConfiguracoes.Fields("X_BLOCO_K").Value) Then PopularTmpInventarioK200(parametros)

            Dim arquivo As New System.Text.StringBuilder
            Dim bloco0 = New GeracaoBloco0(parametros, ProgressBar, st_Status, tbConfiguracoes).GerarBloco0(ObterVersaoLayout())
            arquivo.Append(bloco0)

            tbConfiguracoes.MoveFirst()
            arquivo.Append(New GeracaoBlocoH(parametros, ProgressBar, st_Status, tbConfiguracoes).GerarBlocoH())

            ' Without block K (setting X_BLOCO_K) GeracaoBlocoK writes nothing: the block opens
            ' with no data and closes counting its two lines.
            Dim blocoK = New GeracaoBlocoK(parametros, ProgressBar, st_Status, CBool(tbConfiguracoes.Fields("X_BLOCO_K").Value)).GerarBlocoK()
            If blocoK = "" Then
                blocoK = "|K001|1|" & Environment.NewLine & "|K990|2|" & Environment.NewLine
            End If
            arquivo.Append(blocoK)

            arquivo.Append(New GeracaoBloco1(parametros, ProgressBar, st_Status).GerarBloco1(bloco0))
            arquivo.Append(GerarBloco9(arquivo.ToString()))

            If Not System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            Dim Arquivo_Atual As String = System.IO.Path.Combine(txt_Caminho_Arquivo.Text, Arquivo_Executar)
            System.IO.File.WriteAllText(Arquivo_Atual, arquivo.ToString(), System.Text.Encoding.GetEncoding("ISO-8859-1"))

            Dim Tempo As TimeSpan = Now.Subtract(Inicio)
            TreeView.Nodes.Add("Informações Arquivo SPED Fiscal.")
            TreeView.Nodes.Add("Arquivo Gerado: " & Arquivo_Atual)
            TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalMinutes.ToString("0.000000") & " minutos e " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            For i As Integer = 0 To TreeView.Nodes.Count - 1
                If Mid(TreeView.Nodes.Item(i).Text, 1, 16) = "Arquivo Gerado: " Then TreeView.Nodes.Item(i).BackColor = Color.Lavender
            Next

            ProgressBar.Visible = False
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        Finally
            Call Loading_Fim()
            If tbConfiguracoes.State = 1 Then tbConfiguracoes.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Block 9, the file's closing: one 9900 per record type with its count (block 9's own
    ''' records included), 9990 with the lines of the block and 9999 with the lines of the file.
    ''' </summary>
    Private Shared Function GerarBloco9(ByVal arquivo As String) As String
        Dim registros = arquivo.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(linha) linha.Split("|"c)(1)).ToList()
        Dim grupos = registros.GroupBy(Function(registro) registro).ToList()
        ' 9001, 9990 and 9999 once each; 9900 once per record type of the file and of block 9.
        Dim linhas9900 As Integer = grupos.Count + 4
        Dim bloco9 As New System.Text.StringBuilder
        bloco9.AppendLine("|9001|0|")
        For Each grupo In grupos
            bloco9.AppendLine("|9900|" & grupo.Key & "|" & grupo.Count() & "|")
        Next
        bloco9.AppendLine("|9900|9001|1|")
        bloco9.AppendLine("|9900|9900|" & linhas9900 & "|")
        bloco9.AppendLine("|9900|9990|1|")
        bloco9.AppendLine("|9900|9999|1|")
        bloco9.AppendLine("|9990|" & (linhas9900 + 3) & "|")
        bloco9.AppendLine("|9999|" & (registros.Count + linhas9900 + 3) & "|")
        Return bloco9.ToString()
    End Function

End Class
