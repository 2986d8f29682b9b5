Imports System.Drawing.Printing

''' <summary>
''' Routines the forms share that no other file declared: report printing, form release, focus
''' colours, the edit lock of a record, the manual history log, the day balance of the till and
''' the MD5 of a quote's item log.
''' </summary>
Partial Module Procedures

    ''' <summary>
    ''' Prints a Crystal layout (rpt\Grafico, rpt\Texto or rpt\Personalizado, by the style the
    ''' print settings screen stored in Imp_Estilo) filtered by Ds_Formula_Relatorio, to the printer
    ''' (Imp_Destino 1) or else to a viewer window. X_Documento_PDV marks the slips of the till
    ''' (DANFE, carnê, receipts): their viewer shows no group tree nor export button. Nr_Tipo_Impressao
    ''' is the POS print setting (TipoImpressaoPOS): on a roll (Bobina) the margins are not shifted.
    ''' </summary>
    Public Sub Centra_Relatorio(ByVal Ds_Relatorio As String, ByVal Ds_Titulo As String, ByVal Ds_Titulo_Relatorio As String,
                                ByVal X_Documento_PDV As Boolean, ByVal Nr_Tipo_Impressao As Integer)

        Dim Relatorio As New CrystalDecisions.CrystalReports.Engine.ReportDocument

        Try

            frm_Principal.st_Status.Text = "Aguarde... Gerando Relatório."
            Application.DoEvents()

            ' The print settings screen leaves 0 when it was closed without a choice. The NFC-e/SAT till's
            ' slips open no such screen and set the style only: the last destination chosen, else the viewer.
            If Imp_Estilo = 0 Then
                frm_Principal.st_Status.Text = "Pronto. Impressão Cancelada."
                Exit Sub
            End If

            Dim Arquivo As String = Configura_Relatorio(Imp_Estilo, Ds_Relatorio)
            If Arquivo = "" Then
                frm_Principal.st_Status.Text = "Pronto. Impressão Cancelada."
                Exit Sub
            End If

            Loading_Inicia()

            Relatorio.FileName = Arquivo

            Dim Conexao As New CrystalDecisions.Shared.ConnectionInfo
            Conexao.IntegratedSecurity = False
            Conexao.ServerName = Ds_ServerName_Relatorio
            Conexao.DatabaseName = Ds_DatabaseName_Relatorio
            Conexao.UserID = User_DB
            Conexao.Password = Senha_DB

            For Each Tabela As CrystalDecisions.CrystalReports.Engine.Table In Relatorio.Database.Tables
                Dim LogOn As CrystalDecisions.Shared.TableLogOnInfo = Tabela.LogOnInfo
                LogOn.ConnectionInfo = Conexao
                Tabela.ApplyLogOnInfo(LogOn)
            Next
            Relatorio.SetDatabaseLogon(Conexao.UserID, Conexao.Password, Conexao.ServerName, Conexao.DatabaseName)

            If Trim(Ds_Formula_Relatorio) <> "" Then
                Relatorio.DataDefinition.RecordSelectionFormula = Ds_Formula_Relatorio
                Relatorio.RecordSelectionFormula = Ds_Formula_Relatorio
            End If

            Relatorio.DataDefinition.FormulaFields("Nome_Empresa").Text = "'" & frm_Principal.st_Empresa.Text & "'"
            Relatorio.DataDefinition.FormulaFields("Titulo_Relatorio").Text = "'" & Ds_Titulo_Relatorio & "'"

            Loading_Fim()

            If Imp_Destino = 1 Then

                Dim Dialogo As New PrintDialog
                If Ds_Impressora_Padrao <> "" AndAlso PrinterSettings.InstalledPrinters.Cast(Of String).Contains(Ds_Impressora_Padrao) Then
                    Relatorio.PrintOptions.PrinterName = Ds_Impressora_Padrao
                Else
                    Relatorio.PrintOptions.PrinterName = Dialogo.PrinterSettings.PrinterName
                End If
                Relatorio.PrintToPrinter(CInt(Dialogo.PrinterSettings.Copies), False, 0, 0)

            Else

                Dim Visualizador As New CrystalDecisions.Windows.Forms.CrystalReportViewer
                Visualizador.Dock = DockStyle.Fill
                Visualizador.SelectionFormula = Ds_Formula_Relatorio
                If X_Documento_PDV Then
                    Visualizador.DisplayGroupTree = False
                    Visualizador.ShowExportButton = False
                End If
                Visualizador.ReportSource = Relatorio

                Dim Janela As New Form
                Janela.Text = "Impressão - " & StrConv(Ds_Titulo, VbStrConv.ProperCase)
                Janela.WindowState = FormWindowState.Maximized
                Janela.KeyPreview = True
                Janela.Controls.Add(Visualizador)
                Janela.ShowDialog()
                Janela.Dispose()

            End If

            frm_Chamou_Relatorio = String.Empty
            Ds_Formula_Relatorio = String.Empty
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Loading_Fim()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Ds_Relatorio, "", Nothing)
        Finally
            ' The caller's key is given back, printed or cancelled, so that the next search takes its own caller (frm_Nome).
            frm_Chamou = String.Empty
            Relatorio.Close()
            Relatorio.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Called by a form as it closes, after its recordsets are closed: the form is disposed, its
    ''' memory given back and the status bar cleared.
    ''' </summary>
    Public Sub Libera_Form(ByVal Formulario As Form)

        Try
            If Formulario IsNot Nothing AndAlso Not Formulario.IsDisposed Then Formulario.Dispose()
            GC.Collect()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Gives every text box and combo of the form (inner panels included) the focus colour of
    ''' ComFocus/SemFocus: lavender while it holds the focus, white after.
    ''' </summary>
    Public Sub Cria_TxtFoco(ByVal Formulario As Control)

        Try
            For Each Controle As Control In Formulario.Controls
                If TypeOf Controle Is TextBoxBase OrElse TypeOf Controle Is ComboBox Then
                    AddHandler Controle.GotFocus, AddressOf TxtFoco_GotFocus
                    AddHandler Controle.LostFocus, AddressOf TxtFoco_LostFocus
                ElseIf Controle.HasChildren Then
                    Cria_TxtFoco(Controle)
                End If
            Next
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try

    End Sub

    Private Sub TxtFoco_GotFocus(sender As Object, e As EventArgs)
        CType(sender, Control).BackColor = System.Drawing.Color.Lavender
    End Sub

    Private Sub TxtFoco_LostFocus(sender As Object, e As EventArgs)
        If CType(sender, Control).Enabled Then CType(sender, Control).BackColor = System.Drawing.Color.White
    End Sub

    ''' <summary>
    ''' The edit lock of the record the recordset stands on (NR_REGISTRO_BLOQUEADO_EDICAO,
    ''' CD_USUARIO_EDITANDO_REGISTRO), kept only while X_Bloquear_Registros_Edicao is set.
    ''' Comando 1 (entering edit) returns True, with a message, when another user holds the lock,
    ''' and otherwise takes it; 0 (new record, closing) and 2 (cancel) give back this user's lock.
    ''' </summary>
    Public Function Set_Registro_Bloqueado(ByVal X_Mensagem As Boolean, ByVal Comando As Integer, ByVal Tabela As ADODB.Recordset, ByVal Formulario As Form) As Boolean

        Try

            If Not Variaveis.X_Bloquear_Registros_Edicao Then Return False
            If Tabela Is Nothing OrElse Tabela.State <> 1 Then Return False
            If Tabela.RecordCount = 0 OrElse Tabela.EOF Then Return False

            Dim Cd_Usuario_Editando As Object = Tabela.Fields("CD_USUARIO_EDITANDO_REGISTRO").Value

            Select Case Comando

                Case 1

                    If IsNumeric(Tabela.Fields("NR_REGISTRO_BLOQUEADO_EDICAO").Value) AndAlso CLng(Tabela.Fields("NR_REGISTRO_BLOQUEADO_EDICAO").Value) <> 0 AndAlso
                       IsNumeric(Cd_Usuario_Editando) AndAlso CStr(Cd_Usuario_Editando) <> CStr(Variaveis.Codigo_Usuario) Then

                        If X_Mensagem Then
                            Dim Ds_Login As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "DS_LOGIN", "TBL_USUARIOS", "CD_CODUSUARIO = " & CLng(Cd_Usuario_Editando), "", "", False)
                            MsgBox("REGISTRO BLOQUEADO!" & vbCrLf &
                                   "OS DADOS ATUAIS ESTÃO SENDO EDITADOS POR OUTRO USUÁRIO." & vbCrLf &
                                   "CÓDIGO USUÁRIO: " & Ds_Login, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        End If
                        Return True

                    End If

                    Tabela.Fields("NR_REGISTRO_BLOQUEADO_EDICAO").Value = 1
                    Tabela.Fields("CD_USUARIO_EDITANDO_REGISTRO").Value = Variaveis.Codigo_Usuario
                    Tabela.Update()

                Case 0, 2

                    If IsNumeric(Cd_Usuario_Editando) AndAlso CStr(Cd_Usuario_Editando) = CStr(Variaveis.Codigo_Usuario) Then
                        Tabela.Fields("NR_REGISTRO_BLOQUEADO_EDICAO").Value = 0
                        Tabela.Fields("CD_USUARIO_EDITANDO_REGISTRO").Value = DBNull.Value
                        Tabela.Update()
                    End If

            End Select

            Return False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes one row of the history log (TBL_LOG) for a change the form makes outside the screen
    ''' comparison of Grava_Vetor_Dados_Tela: the record's key, its table, the field and the new
    ''' and former values.
    ''' </summary>
    Public Sub Gravar_Log_Manual(ByVal Chave_PK_Tabela As Object, ByVal Tabela As String, ByVal Ds_Campo As String,
                                 ByVal Ds_Dados_Atuais As Object, Optional ByVal Ds_Dados_Anteriores As Object = "",
                                 Optional ByVal Formulario As Form = Nothing)

        Try

            Dim Conexao As ADODB.Connection = If(CnBanco_Log.State = 1, CnBanco_Log, CnBanco)
            Dim Nome_Formulario As String = If(Formulario Is Nothing, "", Formulario.Name)
            Dim Titulo_Formulario As String = If(Formulario Is Nothing, "", Formulario.Text)

            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = Conexao
            Cmd.CommandText = "INSERT INTO DBO.TBL_LOG (CD_USUARIO, CD_CHAVE_TABELA, CD_FORMULARIO, DS_FORMULARIO, DS_NOMEFORM, DT_LOG, DS_CAMPO, DS_DADOS_ATUAIS, DS_DADOS_ANTERIORES, DS_TABELA) " &
                              "VALUES (?, ?, 0, ?, ?, GETDATE(), ?, ?, ?, ?)"
            For Each Valor As Object In New Object() {CInt(Variaveis.Codigo_Usuario), CStr(Chave_PK_Tabela), Mid(Titulo_Formulario, 1, 100), Mid(Nome_Formulario, 1, 200),
                                                      Ds_Campo, CStr(If(IsDBNull(Ds_Dados_Atuais), "", Ds_Dados_Atuais)), CStr(If(IsDBNull(Ds_Dados_Anteriores), "", Ds_Dados_Anteriores)), Tabela}
                Cmd.Parameters.Append(Cmd.CreateParameter("", If(TypeOf Valor Is Integer, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adVarChar), ADODB.ParameterDirectionEnum.adParamInput, 4000, Valor))
            Next
            Cmd.Execute()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Tabela, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the till's day balance (TBL_PDV_IMPRESSORAS.VL_SALDO_VENDA_DIA_SOLICITAR_SANGRIA_CAIXA,
    ''' which Verifica_Saldo_Dia_Sangria compares with the withdrawal limit): a withdrawal (SANGRIA)
    ''' and a cancelled coupon (CANCELAMENTO_CUPOM) take the amount out, a top-up (SUPRIMENTO) and a
    ''' sale (VENDA) put it in.
    ''' </summary>
    Public Sub Atualiza_Saldo_Dia_Sangria(ByVal Valor As Decimal, ByVal Tipo As String)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Saldo Dia Sangria."
            Application.DoEvents()

            Dim Sinal As Decimal = If(Tipo = "SANGRIA" OrElse Tipo = "CANCELAMENTO_CUPOM", -1D, 1D)

            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = CnBanco
            Cmd.CommandText = "UPDATE DBO.TBL_PDV_IMPRESSORAS SET VL_SALDO_VENDA_DIA_SOLICITAR_SANGRIA_CAIXA = ISNULL(VL_SALDO_VENDA_DIA_SOLICITAR_SANGRIA_CAIXA, 0) + ? WHERE CD_IMPRESSORA = ?"
            Cmd.Parameters.Append(Cmd.CreateParameter("VL", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , CDbl(Sinal * Valor)))
            Cmd.Parameters.Append(Cmd.CreateParameter("CD", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CInt(Val(Cd_Impressora))))
            Cmd.Execute()

            GravarMD5("CD_IMPRESSORA = " & CInt(Val(Cd_Impressora)), "TBL_PDV_IMPRESSORAS", "")

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Tipo, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Recomputes the MD5 of a quote's item log (TBL_ORCAMENTOS_ITENS_LOG), all its items or one.
    ''' </summary>
    Public Sub MD5_Orcamento_Itens_LOG(ByVal Cod_Orcamento As String, Optional ByVal Cod_Item As String = "")

        Try
            If Not IsNumeric(Cod_Orcamento) Then Exit Sub
            GravarMD5("CD_ORCAMENTO = " & CLng(Cod_Orcamento) & If(IsNumeric(Cod_Item), " AND CD_ITEM = " & CLng(Cod_Item), ""),
                      "TBL_ORCAMENTOS_ITENS_LOG", "")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Opens a screen of the till over the main window, centred and modal, if the user may use it.
    ''' </summary>
    Public Sub CentraFormulario(ByVal Formulario As Form)
        Formulario.StartPosition = FormStartPosition.CenterScreen
        CentraMDIFilho_Modal(Formulario)
    End Sub

End Module
