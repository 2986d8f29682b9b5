' Validates point-of-sale input against database restrictions for client equipment, payment
' methods, wallets (carteiras), credit-analysis dates and materials controlled by the Polícia
' Federal. Each function opens its own client-side ADO Recordset on the shared ConexaoBd.CnBanco
' connection and loads the rows for one key through Abrir_RecordSet. Where a second key must be
' tested, it narrows those rows with Filter and reads RecordCount again. Progress is written to
' frm_Principal.st_Status, field errors go through Provider_Erro on frm_Principal.ErrorProvider,
' and exceptions are handed to Trata_Erros with the method name instead of being rethrown.
' Verifica_Produto_Controlado_Policia_Federal and Verifica_Licenca_PF apply the same licence-date
' rule: the first marks the product field and appends notes to an observation field, the second
' reports through a message box.
Imports System.Security
Imports ADODB
Imports MRG.Controls.UI
Imports nMivorio.Tools
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Negocios
Imports BemaFiscal
Imports BemaFiscal.Enums
Imports Mivorio.Mapper
Imports Mivorio.Empresarial.BD.Enumeradores.TabelasJoins
Imports Mivorio.Empresarial.Enums
Imports Mivorio.Mapper.Usuario
Imports nMivorio.Configuracoes
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Bibliotecas

Partial Module Funcoes
    ''' <summary>
    ''' Returns the description of the equipment typed in Campo_Equipamnento if the entity is
    ''' allowed to use it, and "" otherwise. As a side effect it clears the field and marks an error
    ''' when the equipment is refused.
    ''' </summary>
    Public Function Get_Equipamentos_Entidades(ByVal Campo_Equipamnento As Control, ByVal Ds_Equipamento As String, ByVal Cod_Entidade As String) As String
        Try
            ' Both codes must be numeric before anything runs, because they are concatenated as
            ' bare numbers into the SQL text and the Filter expression.
            If Not IsNumeric(Campo_Equipamnento.Text) Then
                Get_Equipamentos_Entidades = ""
                Exit Function
            End If

            If Not IsNumeric(Cod_Entidade) Then
                Get_Equipamentos_Entidades = ""
                Exit Function
            End If
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Equipamentos."
            Dim rst_EquipamentoED As Recordset = New Recordset
            With rst_EquipamentoED
                Dim strSQL As String
                Dim DescricaoEquipamento As String = ""

                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount exact and lets Filter work on the rows
                ' already loaded, which the two-step count below depends on.
                .CursorLocation = CursorLocationEnum.adUseClient

                strSQL = "SELECT CD_EQUIPAMENTO, DS_EQUIPAMENTO FROM DBO.SEL_ENTIDADES_EQUIPAMENTOS WHERE CD_ENTIDADE  = " & Cod_Entidade

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Campo_Equipamnento.FindForm.Name, rst_EquipamentoED, strSQL)
                strSQL = String.Empty

                ' An entity with no equipment rows is treated as unrestricted, so the caller's
                ' Ds_Equipamento comes back unchanged and no query on the code is made.
                If .RecordCount > 0 Then
                    ' After the filter, RecordCount counts only matching rows. For example, if the
                    ' entity owns equipment 3 and 7 and the field holds 5, the count drops to 0,
                    ' the error is shown, the field is emptied and "" is returned.
                    .Filter = "CD_EQUIPAMENTO = " & Campo_Equipamnento.Text
                    If .RecordCount > 0 Then
                        DescricaoEquipamento = .Fields("DS_EQUIPAMENTO").Value
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, Campo_Equipamnento, "Equipamento não Liberado para a Entidade Atual!")
                        Campo_Equipamnento.Text = ""
                        DescricaoEquipamento = ""
                    End If
                Else
                    DescricaoEquipamento = Ds_Equipamento
                End If
                .Close()
                rst_EquipamentoED = Nothing
                Return DescricaoEquipamento
            End With
        Catch ex As Exception
            ' Any failure is reported and yields "", the same as a refused equipment, so callers
            ' cannot tell the two cases apart by the result.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Campo_Equipamnento.FindForm.Name, Nothing)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Tells whether payment method Cod_FrPagto is allowed for material codigo. It returns True
    ''' when the material has no restriction rows at all, or when the method is among them.
    ''' </summary>
    Public Function X_Forma_Pagamento_Autorizada_Material(ByVal Formulario As Form, ByVal codigo As String, ByVal Cod_FrPagto As String) As Boolean
        Dim retorno As Boolean
        Try
            ' Leaving here, before retorno or the function value is set, returns the Boolean
            ' default False.
            If Not IsNumeric(codigo) Then
                Exit Function
            End If
            If Not IsNumeric(Cod_FrPagto) Then
                Exit Function
            End If
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento Autorizada."

            retorno = True

            Dim rst_Forma_Pagto_Auto As Recordset = New Recordset
            With rst_Forma_Pagto_Auto
                Dim strSQL As String

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                strSQL = "SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO FROM DBO.SEL_MATERIAIS_FORMA_PAGAMENTO_AUTORIZADAS" & _
                         " WHERE CD_MATERIAL  = " & codigo

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "Formulario As Form", rst_Forma_Pagto_Auto, strSQL)
                strSQL = String.Empty

                ' A material with no rows in the view is unrestricted. For example, a material
                ' limited to methods 1 and 4 gives False for method 2, while a material with no
                ' rows gives True for any method.
                If .RecordCount > 0 Then
                    .Filter = "CD_FORMA_PAGAMENTO = " & Cod_FrPagto
                    If .RecordCount <= 0 Then
                        retorno = False
                    End If
                End If
                .Close()
            End With
            rst_Forma_Pagto_Auto = Nothing
            X_Forma_Pagamento_Autorizada_Material = retorno
        Catch ex As Exception
            ' The function value is assigned only at the end of the Try block, so an exception
            ' makes the call return False.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Same rule as X_Forma_Pagamento_Autorizada_Material, applied to wallets: True when the
    ''' material has no wallet rows or lists Cod_Carteira, False for non-numeric input, a missing
    ''' match or an exception.
    ''' </summary>
    Public Function X_Carteira_Autorizada_Material(ByVal Formulario As Form, ByVal codigo As String, ByVal Cod_Carteira As String) As Boolean
        Dim retorno As Boolean
        Try
            If Not IsNumeric(codigo) Then
                Exit Function
            End If
            If Not IsNumeric(Cod_Carteira) Then
                Exit Function
            End If
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento Autorizada."

            retorno = True

            Dim rst_Carteira_Auto As Recordset = New Recordset
            With rst_Carteira_Auto
                Dim strSQL As String

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                strSQL = "SELECT CD_CARTEIRA, DS_CARTEIRA FROM DBO.SEL_MATERIAIS_CARTEIRA_AUTORIZADAS" & _
                         " WHERE CD_MATERIAL  = " & codigo

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "Formulario As Form", rst_Carteira_Auto, strSQL)
                strSQL = String.Empty

                ' The filter runs only when restriction rows exist. With none, retorno keeps the
                ' True set above.
                If .RecordCount > 0 Then
                    .Filter = "CD_CARTEIRA = " & Cod_Carteira
                    If .RecordCount <= 0 Then
                        retorno = False
                    End If
                End If
                .Close()
            End With
            rst_Carteira_Auto = Nothing
            X_Carteira_Autorizada_Material = retorno
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Returns the latest credit-analysis consultation date of an entity as a String. It keeps
    ''' "01/01/1900" when the code is non-numeric or the query fails.
    ''' </summary>
    Public Function Get_Data_Ultima_Consulta_Analise_Credito(ByVal Cod_Entidade) As String
        Dim retorno As String = "01/01/1900"
        Dim sqlstring As String = String.Empty

        Try
            If Not IsNumeric(Cod_Entidade) Then
                Return retorno
            End If

            Dim rst_Analise As Recordset = New Recordset
            With rst_Analise
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' State 1 is adStateOpen. Closing first lets properties and a new open be applied
                ' to a recordset that might already be open.
                If .State = 1 Then .Close()
                ' MAX without GROUP BY always yields exactly one row, and ISNULL replaces the null
                ' MAX of an entity with no consultations, so the field always holds a value.
                sqlstring = "SELECT ISNULL(MAX(DT_CONSULTA), 0) AS DT_CONSULTA" & _
                            " FROM dbo.TBL_ANALISE_CREDITO_CONSULTAS" & _
                            " WHERE CD_ENTIDADE = " & Cod_Entidade

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", rst_Analise, sqlstring)
                sqlstring = String.Empty
                If .RecordCount > 0 Then
                    ' Assigning the date to a String uses the current culture's date format, so
                    ' the text can differ from the default literal in layout.
                    retorno = .Fields("DT_CONSULTA").Value
                End If
            End With
            rst_Analise.Close()
            rst_Analise = Nothing
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try

        Return retorno
    End Function
    ''' <summary>
    ''' Validates a controlled product for a client before it is sold. It returns False when the
    ''' Polícia Federal licence or product authorization fails, marking txt_Produto with the reason.
    ''' It also appends licence and shipping-hazard notes to txt_OBS_Produto, once each.
    ''' </summary>
    Public Function Verifica_Produto_Controlado_Policia_Federal(ByVal Formulario As Form, ByVal txt_Cliente As Control, ByVal txt_NrQuantidade As Control, ByVal txt_OBS_Produto As Control, ByVal txt_DtEmissao As Control, ByVal txt_Produto As Control) As Boolean
        ' The result starts as True. Non-numeric codes and uncontrolled materials therefore pass,
        ' and an exception leaves whatever value was set before it.
        Verifica_Produto_Controlado_Policia_Federal = True
        Try
            If Not IsNumeric(txt_Produto.Text) OrElse Not IsNumeric(txt_Cliente.Text) Then
                Exit Function
            End If

            Dim rst_Tabela_Empresa As Recordset = New Recordset
            Dim sqltext As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Empresas."

            With rst_Tabela_Empresa
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                If .State = 1 Then .Close()
            End With

            sqltext = " SELECT X_CONTROLADO" & _
                      " FROM DBO.TBL_MATERIAIS" & _
                      " WHERE CD_MATERIAL = " & txt_Produto.Text

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, rst_Tabela_Empresa, sqltext)
            sqltext = String.Empty

            If rst_Tabela_Empresa.RecordCount > 0 Then

                ' Only materials flagged X_CONTROLADO get the licence checks and notes. All others
                ' go straight to closing the recordset.
                If rst_Tabela_Empresa.Fields("X_CONTROLADO").Value = True Then
                    ' The branches below act only when this level is 1 or 2. Level 1 also enables
                    ' the notes and the date checks, and level 2 only the authorization check.
                    Dim Vl_Licenca_Policia_Federal As Integer = 1

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Informações Polícia Federal - Produto Controlado."

                    Dim rst_Dados_Entidade As Recordset = New Recordset

                    With rst_Dados_Entidade
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient


                        sqltext = "SELECT NR_LICENCA_PF, DT_LICENCA_PF, DT_LIBERA_VENDA_PF, DT_PROTOCOLO_PF" & _
                                  " FROM DBO.TBL_ENTIDADES_DADOS_ADICIONAIS" & _
                                  " WHERE CD_ENTIDADE = " & txt_Cliente.Text

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, rst_Dados_Entidade, sqltext)
                        sqltext = String.Empty

                        ' This call runs before the entity row is tested, so it is made whether or
                        ' not the client has additional data. It receives the raw text of the form
                        ' fields.
                        Call Limite_Venda_Mes(txt_Cliente.Text, txt_Produto.Text, txt_NrQuantidade.Text, txt_DtEmissao.Text, Vl_Licenca_Policia_Federal)

                        If rst_Dados_Entidade.RecordCount > 0 Then

                            If Vl_Licenca_Policia_Federal = 1 Or Vl_Licenca_Policia_Federal = 2 Then
                                If Not Verifica_Produto_Autorizados_PF(txt_Cliente.Text, txt_Produto.Text) Then
                                    Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Produto não Autorizado Polícia Federal - Verifique Cadastro do Cliente.")
                                    Verifica_Produto_Controlado_Policia_Federal = False
                                End If
                            End If

                            If Vl_Licenca_Policia_Federal = 1 Then
                                If Not txt_OBS_Produto Is Nothing Then
                                    ' The "Licença PF. " marker stops the notes from being
                                    ' appended again when the same line is validated more than
                                    ' once.
                                    If txt_OBS_Produto.Text.IndexOf("Licença PF. ") < 0 Then
                                        If Not IsDBNull(rst_Dados_Entidade.Fields("NR_LICENCA_PF").Value) Then
                                            txt_OBS_Produto.Text = txt_OBS_Produto.Text & "Licença PF. " & rst_Dados_Entidade.Fields("NR_LICENCA_PF").Value & " "
                                        End If
                                        If Not IsDBNull(rst_Dados_Entidade.Fields("DT_LICENCA_PF").Value) Then
                                            txt_OBS_Produto.Text = txt_OBS_Produto.Text & "Dt. Vencimento: " & rst_Dados_Entidade.Fields("DT_LICENCA_PF").Value & " "
                                        End If
                                        If Not IsDBNull(rst_Dados_Entidade.Fields("DT_PROTOCOLO_PF").Value) Then
                                            txt_OBS_Produto.Text = txt_OBS_Produto.Text & "Dt. Protocolo Renovação: " & rst_Dados_Entidade.Fields("DT_PROTOCOLO_PF").Value & " "
                                        End If
                                    End If
                                End If

                                ' Date rule: an emission later than the licence date is an error
                                ' unless DT_LIBERA_VENDA_PF exists and the emission is on or
                                ' before it. For example, an emission one day after licence expiry
                                ' but before the release date shows the error, then clears it, and
                                ' the result stays True.
                                If Not IsDBNull(rst_Dados_Entidade.Fields("DT_LICENCA_PF").Value) Then
                                    If CDate(txt_DtEmissao.Text) > CDate(rst_Dados_Entidade.Fields("DT_LICENCA_PF").Value) Then
                                        Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Data de Emissão da Nota Fiscal é Maior que a Data de Licença da Polícia Federal.")

                                        If Not IsDBNull(rst_Dados_Entidade.Fields("DT_LIBERA_VENDA_PF").Value) Then

                                            If CDate(txt_DtEmissao.Text) <= CDate(rst_Dados_Entidade.Fields("DT_LIBERA_VENDA_PF").Value) Then
                                                ' An empty message clears the error set just above,
                                                ' so the extension granted by the release date
                                                ' leaves no mark on the field.
                                                Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
                                            Else
                                                Verifica_Produto_Controlado_Policia_Federal = False
                                            End If
                                        Else
                                            Verifica_Produto_Controlado_Policia_Federal = False
                                        End If
                                    End If
                                Else

                                    ' A client row without a licence date blocks the sale only
                                    ' while X_Valida_Licenca_Policia_Federal is set.
                                    If X_Valida_Licenca_Policia_Federal Then
                                        Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Data de Licença da Polícia Federal Inválida - Verifique Cadastro do Cliente.")
                                        Verifica_Produto_Controlado_Policia_Federal = False
                                    End If

                                End If
                            End If
                        Else
                            ' With no additional-data row for the client, levels 1 and 2 fail only
                            ' under the same X_Valida_Licenca_Policia_Federal setting.
                            If Vl_Licenca_Policia_Federal = 1 Or Vl_Licenca_Policia_Federal = 2 Then
                                If X_Valida_Licenca_Policia_Federal Then
                                    Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Data de Licença da Polícia Federal não Localizada - Verifique Cadastro do Cliente.")
                                    Verifica_Produto_Controlado_Policia_Federal = False
                                End If
                            End If
                        End If
                        .Close()
                    End With

                    rst_Dados_Entidade = Nothing

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Informações Sub-Grupo - Produto Controlado."

                    ' The subgroup lookup runs for every controlled material, whatever the licence
                    ' outcome, so the hazard notes are added even when the result is False.
                    Dim Cod_Subgrupo As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
                    Dim rst_Subgrupo_Material As Recordset = New Recordset

                    With rst_Subgrupo_Material
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient


                        sqltext = "SELECT DS_GRUPO_EMBARQUE, NR_CLASSE_RISCO, NR_ONU" & _
                                  " FROM DBO.TBL_MATERIAIS_SUBGRUPO" & _
                                  " WHERE CD_SUBGRUPO = " & Cod_Subgrupo

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, rst_Subgrupo_Material, sqltext)
                        sqltext = String.Empty

                        If Not txt_OBS_Produto Is Nothing Then
                            ' The "Grupo Embarque. " marker plays the same role as the licence
                            ' marker, keeping the hazard notes from being duplicated.
                            If txt_OBS_Produto.Text.IndexOf("Grupo Embarque. ") < 0 Then
                                If Not IsDBNull(rst_Subgrupo_Material.Fields("DS_GRUPO_EMBARQUE").Value) Then
                                    txt_OBS_Produto.Text = txt_OBS_Produto.Text & "Grupo Embarque. " & rst_Subgrupo_Material.Fields("DS_GRUPO_EMBARQUE").Value & " "
                                End If
                                If Not IsDBNull(rst_Subgrupo_Material.Fields("NR_CLASSE_RISCO").Value) Then
                                    txt_OBS_Produto.Text = txt_OBS_Produto.Text & "Classe Risco: " & rst_Subgrupo_Material.Fields("NR_CLASSE_RISCO").Value & " "
                                End If
                                If Not IsDBNull(rst_Subgrupo_Material.Fields("NR_ONU").Value) Then
                                    txt_OBS_Produto.Text = txt_OBS_Produto.Text & "ONU: " & rst_Subgrupo_Material.Fields("NR_ONU").Value & " "
                                End If
                            End If
                        End If
                        .Close()
                    End With

                    rst_Subgrupo_Material = Nothing

                End If
            End If

            ' The material recordset is closed on both the controlled and the uncontrolled path.
            With rst_Tabela_Empresa
                .Close()
            End With

            rst_Tabela_Empresa = Nothing
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Checks the licence and product authorization for an emission date, entity and product
    ''' without touching any form control. It returns True unless a rule fails, and on failure shows
    ''' the last message set in a message box.
    ''' </summary>
    Public Function Verifica_Licenca_PF(ByVal Dt_Emissao As String, ByVal Cod_Entidade As String, ByVal Cod_Produto As String)
        Dim retorno As Boolean = True
        Dim Mensagem As String = ""

        Try
            ' Any invalid input returns True at once without querying, so incomplete data never
            ' blocks the caller.
            If Not IsDate(Dt_Emissao) Then
                Return retorno
            End If

            If Not IsNumeric(Cod_Entidade) Then
                Return retorno
            End If

            If Not IsNumeric(Cod_Produto) Then
                Return retorno
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Informações Polícia Federal - Produto Controlado."

            Dim rst_Dados_Entidade As Recordset = New Recordset
            Dim sqlstring As String = ""

            With rst_Dados_Entidade
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient


                sqlstring = "SELECT NR_LICENCA_PF, DT_LICENCA_PF, DT_LIBERA_VENDA_PF, DT_PROTOCOLO_PF" & _
                            " FROM DBO.TBL_ENTIDADES_DADOS_ADICIONAIS" & _
                            " WHERE CD_ENTIDADE = " & Cod_Entidade

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", rst_Dados_Entidade, sqlstring)
                sqlstring = String.Empty


                ' Same date rule as the form-based check. For example, an emission after
                ' DT_LICENCA_PF but on or before DT_LIBERA_VENDA_PF first sets the message and
                ' False, then resets both, ending True.
                If .RecordCount > 0 Then
                    If Not IsDBNull(rst_Dados_Entidade.Fields("DT_LICENCA_PF").Value) Then
                        If CDate(Dt_Emissao) > CDate(rst_Dados_Entidade.Fields("DT_LICENCA_PF").Value) Then
                            Mensagem = "Data de Emissão da Nota Fiscal é Maior que a Data de Licença da Polícia Federal."
                            retorno = False

                            If Not IsDBNull(rst_Dados_Entidade.Fields("DT_LIBERA_VENDA_PF").Value) Then

                                If CDate(Dt_Emissao) <= CDate(rst_Dados_Entidade.Fields("DT_LIBERA_VENDA_PF").Value) Then
                                    Mensagem = ""
                                    retorno = True
                                Else
                                    retorno = False
                                End If
                            Else
                                retorno = False
                            End If
                        End If
                    Else
                        If X_Valida_Licenca_Policia_Federal Then
                            Mensagem = "Data de Licença da Polícia Federal Inválida - Verifique Cadastro do Cliente."
                            retorno = False
                        End If
                    End If
                Else
                    ' A missing entity row is treated like a missing licence date and fails only
                    ' while X_Valida_Licenca_Policia_Federal is set.
                    If X_Valida_Licenca_Policia_Federal Then
                        Mensagem = "Data de Licença da Polícia Federal Inválida - Verifique Cadastro do Cliente."
                        retorno = False
                    End If
                End If

                ' The authorization check runs for every valid input regardless of the licence
                ' outcome. Its message replaces any earlier one, so when both fail the box shows
                ' only this text.
                If Not Verifica_Produto_Autorizados_PF(Cod_Entidade, Cod_Produto) Then
                    Mensagem = "Produto não Autorizado Polícia Federal - Verifique Cadastro do Cliente."
                    retorno = False
                End If

                If .State = 1 Then
                    .Close()
                End If
            End With

            rst_Dados_Entidade = Nothing

            ' Every path that sets retorno to False also sets Mensagem, so the box never appears
            ' with empty text.
            If Not retorno Then
                MsgBox(Mensagem, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            Return retorno
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
            ' After an exception, the value reached so far is returned: True unless a rule had
            ' already failed.
            Return retorno
        End Try
    End Function
End Module
