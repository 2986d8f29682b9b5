' Fills in the tax-rate fields of one item line on the note form from the database. It reads the
' entity typed on frm_Outras_Notas, the item's product code and its CME code, then combines flags
' and rates from tables and views. Get_Aliquota_ICMS and Get_Aliquota_Funrural first call a
' Bloqueia_ routine on the same CME and then fill their text boxes, and both end by calling
' Formata_Campos. Get_Reducao_ICMS, Get_NroFCI and Verifica_Regra_Venda fill the reduction
' percentage and NR_FCI, and check sub-group sale rules against the rows already in
' dgv_Detalhamento. Shared values such as Ds_UF_Entidade, Ds_UF_Filial, Nr_Metodo_Calculo_ST and
' the X_Altera_ permissions are only read here, never set. Each step writes st_Status and calls
' Application.DoEvents so the label repaints between queries, and every exception goes to
' Trata_Erros instead of propagating.
Imports ADODB
Imports System.Windows.Forms

Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets txt_Aliquota_ICMS, txt_PrMargem_ST and txt_AliquotaICMS_ST, along with their enabled
    ''' states, for the current product and CME. Contributor status comes from the entity's NR_IE,
    ''' the CME flags decide which fields apply, the rates depend on whether entity and filial share
    ''' a UF, and user permissions can finally override the enabled states.
    ''' </summary>
    Private Sub Get_Aliquota_ICMS()

        Try

            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            If Not IsNumeric(txt_CME.Text) Then
                Exit Sub
            End If

            ' This runs only after both codes have passed the numeric checks, so a non-numeric
            ' product or CME leaves every field exactly as it was.
            Call Bloqueia_Aliquota_ICMS()

            Dim ICMS_Contribuinte As Long = 0
            Dim NR_IE As String = ""
            ' Stays 0 when the entity is not found, so the Simples branches below, which test for
            ' 4, are not taken.
            Dim CD_TRIBUTACAO As Long

            Dim Tabela As String = ""

            Dim rst As New ADODB.Recordset

            st_Status.Text = "Aguarde... Pesquisando Dados da Entidade."
            Application.DoEvents()

            With rst

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' CLng throws on a non-numeric entity code; the Catch then reports it, and nothing
                ' further in the method runs.
                Tabela = "SELECT NR_IE, CD_TRIBUTACAO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & _
                            CLng(frm_Outras_Notas.txt_Entidade.Text)

                Call Abrir_Recordset(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, Tabela)

                Tabela = String.Empty

                ' A missing entity row is treated like an exempt IE, so the entity counts as a
                ' non-contributor.
                If .RecordCount > 0 Then
                    NR_IE = .Fields("NR_IE").Value
                    CD_TRIBUTACAO = .Fields("CD_TRIBUTACAO").Value
                Else
                    NR_IE = "ISENTO"
                End If

                .Close()

            End With

            rst = Nothing

            ' Only the exact text ISENTO marks a non-contributor (0); any other IE value stored
            ' for the entity gives 1.
            If NR_IE = "ISENTO" Then
                ICMS_Contribuinte = 0
            Else
                ICMS_Contribuinte = 1
            End If

            Dim X_ICMS_Contribuinte As Boolean = False

            st_Status.Text = "Aguarde... Verificando se Entidade é Contribuinte."
            Application.DoEvents()

            'verifica se ICMS é pelo ICMS Contribuinte
            If ICMS_Contribuinte = 1 Then
                ' The CME row carries separate flags for contributors and non-contributors, and
                ' the one picked here alone decides whether the ICMS rate field is used.
                X_ICMS_Contribuinte = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                         "", _
                                                         "X_ICMS_CONTRIBUINTE", _
                                                         "TBL_CME", _
                                                         "CD_CME = " & txt_CME.Text, _
                                                         "", "", False)
            Else
                X_ICMS_Contribuinte = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                         "", _
                                                         "X_ICMS_NAO_CONTRIBUINTE", _
                                                         "TBL_CME", _
                                                         "CD_CME = " & txt_CME.Text, _
                                                         "", "", False)
            End If

            ' When the flag is off the rate is forced to 0 and disabled, and none of the UF-based
            ' rate lookups below run.
            If X_ICMS_Contribuinte = False Then
                txt_Aliquota_ICMS.Enabled = False
                lab_Aliquota_ICMS.Enabled = False
                txt_Aliquota_ICMS.Text = 0
            Else
                txt_Aliquota_ICMS.Enabled = True
                lab_Aliquota_ICMS.Enabled = True
                ' Same UF: the material's own AL_ICMS_DENTRO_UF is tried first, and the note's
                ' filial view is used only as a fallback.
                If Ds_UF_Entidade = Ds_UF_Filial Then

                    st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Material."
                    Application.DoEvents()

                    txt_Aliquota_ICMS.Text = _
                        Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                           "", _
                                           "AL_ICMS_DENTRO_UF", _
                                           "TBL_MATERIAIS", _
                                           "CD_MATERIAL = " & txt_Produto.Text, _
                                           "", "", False)

                    'Verifica se o ICMS é maior que zero, se foi digitado ou está Cadastrado no Material.
                    If Trim(txt_Aliquota_ICMS.Text) <> "" Then
                        ' The text is compared numerically. For example, a material rate of 0 is
                        ' replaced by AL_ICMS_DENTRO from SEL_PESQUISA_UF_FILIAL_NOTA_EMITIDA for
                        ' this note's CD_NOTA, while a blank value skips the fallback entirely.
                        If txt_Aliquota_ICMS.Text <= 0 Then
                            If Ds_UF_Entidade = Ds_UF_Filial Then
                                st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                                Application.DoEvents()
                                'Busca alíquota ICMS Normal
                                txt_Aliquota_ICMS.Text = _
                                        Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                            "", "AL_ICMS_DENTRO", _
                                                            "SEL_PESQUISA_UF_FILIAL_NOTA_EMITIDA", _
                                                            "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text, _
                                                            "", "", False)
                            Else
                                st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                                Application.DoEvents()
                                If (ICMS_Contribuinte = 1) Then
                                    'Busca alíquota ICMS Normal
                                    txt_Aliquota_ICMS.Text = _
                                        Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                            "", "AL_ICMS_FORA", _
                                                            "SEL_PESQUISA_UF_ENTIDADE_NOTA_EMITIDA", _
                                                            "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text, _
                                                            "", "", False)
                                Else
                                    'Busca alíquota ICMS Normal
                                    txt_Aliquota_ICMS.Text = _
                                            Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                                "", "AL_ICMS_DENTRO", _
                                                                "SEL_PESQUISA_UF_ENTIDADE_NOTA_EMITIDA", _
                                                                "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text, _
                                                                "", "", False)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Different UF: whatever the field already holds, whether typed or left from
                    ' an earlier run, is kept unless it is zero or negative.
                    If txt_Aliquota_ICMS.Text <= 0 Then
                        If Ds_UF_Entidade = Ds_UF_Filial Then
                            st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                            Application.DoEvents()
                            'Busca alíquota ICMS Normal para saídas dentro do Estado
                            txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                                        "", "AL_ICMS_DENTRO", _
                                                                        "SEL_PESQUISA_UF_FILIAL_NOTA_EMITIDA", _
                                                                        "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text, _
                                                                        "", "", False)
                        Else
                            ' Contributors get the entity view's AL_ICMS_FORA column, and
                            ' non-contributors get AL_ICMS_DENTRO from the same view, both keyed
                            ' by the note in lbl_Cod.
                            st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                            Application.DoEvents()
                            If ICMS_Contribuinte = 1 Then
                                'Busca alíquota ICMS Normal
                                txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                                            "", "AL_ICMS_FORA", _
                                                                            "SEL_PESQUISA_UF_ENTIDADE_NOTA_EMITIDA", _
                                                                            "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text, _
                                                                            "", "", False)

                            Else
                                'Busca alíquota ICMS Normal
                                txt_Aliquota_ICMS.Text = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                                            "", "AL_ICMS_DENTRO", _
                                                                            "SEL_PESQUISA_UF_ENTIDADE_NOTA_EMITIDA", _
                                                                            "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text, _
                                                                            "", "", False)
                            End If
                        End If
                    End If
                End If

                ' This runs after the fallbacks, so for a same-UF operation a numeric value from
                ' Get_ICMS_Detalhamento_Empresa_Filial replaces any rate found above; a
                ' non-numeric result leaves the earlier value in place.
                If Ds_UF_Entidade = Ds_UF_Filial Then

                    Dim Al_Outros As String = Funcoes.Get_ICMS_Detalhamento_Empresa_Filial(txt_Produto.Text)

                    'Verifica se Al_Outros é numérico.
                    If IsNumeric(Al_Outros) Then
                        txt_Aliquota_ICMS.Text = Al_Outros
                    End If

                End If

            End If

            Dim X_SitTributaria As Boolean = False

            st_Status.Text = "Aguarde... Verificando se Calcula ICMS ST."
            Application.DoEvents()

            ' The ST check runs whatever the ICMS flag above decided, so the ST fields can be
            ' active even when the normal ICMS rate was zeroed.
            X_SitTributaria = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "X_SITTRIBUTARIA", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)

            'verifica parametro  X_SITUACAO_TRIBUTARIA 
            If X_SitTributaria = False Then
                ' With ST off, both the ST rate and the margin are zeroed and disabled, so later
                ' calculations see 0 rather than a stale value.
                txt_AliquotaICMS_ST.Enabled = False
                lab_AliquotaICMS_ST.Enabled = False
                txt_AliquotaICMS_ST.Text = 0

                txt_PrMargem_ST.Enabled = False
                lab_PrMargem_ST.Enabled = False
                txt_PrMargem_ST.Text = 0
            Else

                'Verifica qual Matodo de Cálculo da Mga Nível ST,
                'estando habilitado digitação.

                If Nr_Metodo_Calculo_ST = 1 Then

                    'Verifica qual Sistema de Calculo de ST
                    If Nr_Metodo_Calculo_ST_Base = 1 Then

                        'Verifica se é Simples Nacional.
                        If CD_TRIBUTACAO = 4 Then

                            ' The margin column is chosen like this: a Simples entity
                            ' (CD_TRIBUTACAO 4) in the filial's UF reads
                            ' NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES, while a Simples entity
                            ' elsewhere, or any other regime, reads NR_MARGEM_SITUACAO_TRIBUTARIA,
                            ' both from TBL_MATERIAIS for the product.
                            If Ds_UF_Entidade = Ds_UF_Filial Then

                                st_Status.Text = "Aguarde... Pesquisando Margem ST Simples."
                                Application.DoEvents()

                                txt_PrMargem_ST.Text = _
                                    Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                       "", _
                                                       "NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES", _
                                                       "TBL_MATERIAIS", _
                                                       "CD_MATERIAL = " & txt_Produto.Text, _
                                                       "", "", False)

                            Else

                                st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                                Application.DoEvents()

                                txt_PrMargem_ST.Text = _
                                   Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                      "", _
                                                      "NR_MARGEM_SITUACAO_TRIBUTARIA", _
                                                      "TBL_MATERIAIS", _
                                                      "CD_MATERIAL = " & txt_Produto.Text, _
                                                      "", "", False)

                            End If

                        Else

                            st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                            Application.DoEvents()

                            txt_PrMargem_ST.Text = _
                               Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                  "", _
                                                  "NR_MARGEM_SITUACAO_TRIBUTARIA", _
                                                  "TBL_MATERIAIS", _
                                                  "CD_MATERIAL = " & txt_Produto.Text, _
                                                  "", "", False)

                        End If

                    Else

                        'Verifica se é Simples Nacional.
                        If CD_TRIBUTACAO = 4 Then

                            ' This makes the same column choice as the Nr_Metodo_Calculo_ST_Base =
                            ' 1 branch above.
                            If Ds_UF_Entidade = Ds_UF_Filial Then

                                st_Status.Text = "Aguarde... Pesquisando Margem ST Simples."
                                Application.DoEvents()

                                txt_PrMargem_ST.Text = _
                                    Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                       "", _
                                                       "NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES", _
                                                       "TBL_MATERIAIS", _
                                                       "CD_MATERIAL = " & txt_Produto.Text, _
                                                       "", "", False)

                            Else

                                st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                                Application.DoEvents()

                                txt_PrMargem_ST.Text = _
                                   Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                      "", _
                                                      "NR_MARGEM_SITUACAO_TRIBUTARIA", _
                                                      "TBL_MATERIAIS", _
                                                      "CD_MATERIAL = " & txt_Produto.Text, _
                                                      "", "", False)

                            End If

                        Else

                            st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                            Application.DoEvents()

                            txt_PrMargem_ST.Text = _
                                Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                   "", _
                                                   "NR_MARGEM_SITUACAO_TRIBUTARIA", _
                                                   "TBL_MATERIAIS", _
                                                   "CD_MATERIAL = " & txt_Produto.Text, _
                                                   "", "", False)

                        End If

                    End If

                Else

                    ' When Nr_Metodo_Calculo_ST is not 1, the margin is read per state from
                    ' SEL_MATERIAIS_MARGEM_ST_ESTADOS by product and the entity's UF, and the tax
                    ' regime is not consulted.
                    st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                    Application.DoEvents()

                    txt_PrMargem_ST.Text = _
                       Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          "", _
                                          "NR_MARGEM_SITUACAO_TRIBUTARIA", _
                                          "SEL_MATERIAIS_MARGEM_ST_ESTADOS", _
                                          "CD_MATERIAL = " & txt_Produto.Text & _
                                          " AND DS_UF = '" & Ds_UF_Entidade & "'", _
                                          "", "", False)

                End If

            End If

            'formata os campos
            Call Formata_Campos()

            ' For a logged-in user (Codigo_Usuario not 0), the X_Altera_ permissions override the
            ' enabled states set above. For example, X_Altera_ICMS True re-enables
            ' txt_Aliquota_ICMS even after the CME flag disabled and zeroed it. The values
            ' themselves are not changed.
            If Codigo_Usuario <> 0 Then

                If X_Altera_CME = True Then
                    lkb_CME.Enabled = True
                Else
                    lkb_CME.Enabled = False
                End If

                If X_Altera_CME = True Then
                    txt_CME.Enabled = True
                Else
                    txt_CME.Enabled = False
                End If

                If X_Altera_CME = True Then
                    btn_CME.Enabled = True
                Else
                    btn_CME.Enabled = False
                End If

                If X_Altera_ICMS = True Then
                    txt_Aliquota_ICMS.Enabled = True
                Else
                    txt_Aliquota_ICMS.Enabled = False
                End If

                If X_Altera_ICMS = True Then
                    lab_Aliquota_ICMS.Enabled = True
                Else
                    lab_Aliquota_ICMS.Enabled = False
                End If

                If X_Altera_ICMS = True Then
                    txt_AliquotaICMS_ST.Enabled = True
                Else
                    txt_AliquotaICMS_ST.Enabled = False
                End If

                If X_Altera_ICMS = True Then
                    lab_AliquotaICMS_ST.Enabled = True
                Else
                    lab_AliquotaICMS_ST.Enabled = False
                End If

            End If

            ' This is reached only on success; after an exception the status label keeps the
            ' message of the step that failed.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Errors are reported rather than rethrown, and any fields already written before the
            ' failure keep their new values.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Sets txt_AliquotaFunrural by precedence. If the CME X_FUNRURAL flag is off the rate is 0;
    ''' otherwise a positive AL_FUNRURAL on the entity wins; otherwise the company rate in
    ''' TBL_IMPOSTOS is used, with its column chosen by the length of the entity's document number.
    ''' </summary>
    Private Sub Get_Aliquota_Funrural()

        Try

            If Not IsNumeric(txt_CME.Text) Then
                Exit Sub
            End If

            ' This sets the enabled state from the same X_FUNRURAL flag and also runs
            ' Formata_Campos and sets Pronto before control returns here, so the flag is read
            ' twice per call.
            Call Bloqueia_Aliquota_Funrural()

            Dim X_Funrural As Boolean = False

            st_Status.Text = "Aguarde... Pesquisando se Calculo Funrural."
            Application.DoEvents()

            'verifica parametro  X_FUNRURAL 
            X_Funrural = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "X_FUNRURAL", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)

            st_Status.Text = "Aguarde... Pesquisando Dados Funrural Entidade."
            Application.DoEvents()

            Dim NR_Documento As String = ""
            ' Starting at "0" means a missing entity row or a null AL_FUNRURAL falls through to
            ' the company rate.
            Dim AL_Funrural As String = "0"

            Dim rst As New ADODB.Recordset

            Dim Tabela As String = String.Empty

            With rst

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Tabela = "SELECT NR_CPFCNPJ, AL_FUNRURAL FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & CLng(frm_Outras_Notas.txt_Entidade.Text)

                Call Abrir_Recordset(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, Tabela)

                Tabela = String.Empty

                If .RecordCount > 0 Then
                    NR_Documento = .Fields("NR_CPFCNPJ").Value
                    If Not IsDBNull(.Fields("AL_FUNRURAL").Value) Then
                        AL_Funrural = .Fields("AL_FUNRURAL").Value
                    End If
                End If

                .Close()

            End With

            rst = Nothing

            st_Status.Text = "Aguarde... Pesquisando Aliquota de Funrural."
            Application.DoEvents()

            ' AL_Funrural is a string compared numerically below. For example, an entity rate of
            ' 1.5 is used as it is, while 0 or null leads to the TBL_IMPOSTOS lookup.
            If X_Funrural = False Then
                txt_AliquotaFunrural.Text = 0
            Else

                'Aliquota da Entidade Cadastrada
                If AL_Funrural > 0 Then
                    txt_AliquotaFunrural.Text = AL_Funrural
                Else

                    'Aliquota Busca na empresa de Cadastro
                    If Len(NR_Documento) = 18 Then

                        'PJ
                        AL_Funrural = _
                            Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_FUNRURAL_PJ", "TBL_IMPOSTOS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)

                    Else
                        'PF
                        AL_Funrural = _
                            Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_FUNRURAL", "TBL_IMPOSTOS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)

                    End If

                    ' The PJ column is read only when NR_CPFCNPJ is exactly 18 characters, the
                    ' length of the punctuated form 00.000.000/0000-00; every other length,
                    ' punctuated or not, reads the AL_FUNRURAL column.
                    txt_AliquotaFunrural.Text = AL_Funrural

                End If

            End If

            'formata os campos
            Call Formata_Campos()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Only enables or disables the Funrural rate and its label from the CME X_FUNRURAL flag,
    ''' leaving the value untouched; a non-numeric CME leaves both as they are.
    ''' </summary>
    Private Sub Bloqueia_Aliquota_Funrural()

        Try

            If Not IsNumeric(txt_CME.Text) Then
                Exit Sub
            End If

            Dim X_Funrural As Boolean = False

            st_Status.Text = "Aguarde... Pesquisando se Calculo Funrural."
            Application.DoEvents()

            X_Funrural = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "X_FUNRURAL", "TBL_CME", "CD_CME = " & txt_CME.Text, "", "", False)

            If X_Funrural = False Then
                txt_AliquotaFunrural.Enabled = False
                lab_AliquotaFunrural.Enabled = False
            Else
                txt_AliquotaFunrural.Enabled = True
                lab_AliquotaFunrural.Enabled = True
            End If

            'formata os campos
            Call Formata_Campos()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Sets txt_PrReducao from the reduction configured for the product's type and the destination
    ''' UF. When no configuration row exists, the field keeps its current value instead of being
    ''' cleared.
    ''' </summary>
    Private Sub Get_Reducao_ICMS()

        Try

            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Buscando Tipo do Produto."
            Application.DoEvents()

            Dim Cd_Tipo As String = _
                Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_TIPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)


            st_Status.Text = "Aguarde... Buscando UF do Cliente."
            Application.DoEvents()

            Dim DS_UF As String = ""

            ' Destination index 1 takes the filial's UF. Any other index, including -1 when
            ' nothing is selected, takes the entity UF looked up through the note in lbl_Cod.
            If frm_Outras_Notas.cmb_Nr_Destino_Operacao.SelectedIndex = 1 Then
                DS_UF = Ds_UF_Filial
            Else
                DS_UF = _
                    Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_UF", "SEL_PESQUISA_UF_ENTIDADE_NOTA_EMITIDA", "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text, "", "", False)
            End If

            ' A material without a numeric CD_TIPO skips the reduction lookup.
            If IsNumeric(Cd_Tipo) Then

                st_Status.Text = "Aguarde... Verificando se Configuração de Redução de ICMS."
                Application.DoEvents()

                ' The count comes first, so the value lookup runs only when a matching type and UF
                ' row exists.
                If Busca_Count("TBL_MATERIAIS_TIPOS_ALIQUOTAS_REDUCAO", "CD_TIPO = " & Cd_Tipo & " AND DS_UF = '" & DS_UF & "'") > 0 Then
                    st_Status.Text = "Aguarde... Buscando Redução de Icms."
                    Application.DoEvents()

                    txt_PrReducao.Text = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_RED_ICMS", "TBL_MATERIAIS_TIPOS_ALIQUOTAS_REDUCAO", "CD_TIPO = " & Cd_Tipo & " AND DS_UF = '" & DS_UF & "'", "", "", False)
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Copies NR_FCI for the parent form's filial, the current company and the product into
    ''' txt_NrFCI. No matching row clears the field, while a row with a null NR_FCI leaves the field
    ''' unchanged. Unlike the other routines, this one never sets st_Status back to Pronto.
    ''' </summary>
    Private Sub Get_NroFCI()

        st_Status.Text = "Aguarde... Pesquisando Número FCI do Produto."
        Application.DoEvents()

        Try

            Dim rst As New ADODB.Recordset

            Dim Tabela As String = String.Empty

            With rst

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' CLng throws when either the filial or the product text is not numeric, and the
                ' Catch then reports the error.
                Tabela = "SELECT NR_FCI FROM DBO.TBL_MATERIAIS_FCI WHERE CD_FILIAL = " & CLng(frm_Outras_Notas.ed_Filial.Text) & " AND " & _
                         "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_MATERIAL = " & CLng(txt_Produto.Text)

                Call Abrir_Recordset(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, Tabela)

                Tabela = String.Empty

                If .RecordCount > 0 Then
                    If Not IsDBNull(.Fields("NR_FCI").Value) Then
                        txt_NrFCI.Text = .Fields("NR_FCI").Value
                    End If
                Else
                    txt_NrFCI.Text = ""
                End If

                .Close()

            End With

            rst = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the item may be added and False when a sub-group rule forbids combining it
    ''' with any material already in dgv_Detalhamento. The guards read the text boxes, but the
    ''' queries use the Cod_Material and Cod_CME arguments.
    ''' </summary>
    Private Function Verifica_Regra_Venda(ByVal Cod_Material As Integer, ByVal Cod_CME As Integer) As Boolean

        Try

            If Not IsNumeric(txt_Produto.Text) Then
                Return True
            End If

            If Not IsNumeric(txt_CME.Text) Then
                Return True
            End If

            ' An empty grid means there is nothing to conflict with, so the item is allowed.
            If dgv_Detalhamento.RowCount = 0 Then
                Return True
            End If

            Dim X_Regra_Venda As Boolean = False

            st_Status.Text = "Aguarde... Verificando se Natureza usa Regra de Venda."
            Application.DoEvents()

            ' A CME without X_REGRA_VENDA_SUBGRUPO skips the whole check and returns True.
            X_Regra_Venda = _
                    Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "X_REGRA_VENDA_SUBGRUPO", "TBL_CME", "CD_CME = " & Cod_CME, "", "", False)

            'Verifica se a Natureza pesquisa se existe regras de venda para o SubGrupo.
            If X_Regra_Venda Then

                st_Status.Text = "Aguarde... Pesquisando se Usa Regra de Venda no SubGrupo."
                Application.DoEvents()

                Dim Tabela As String
                Dim rst As New ADODB.Recordset

                With rst

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Dim Cd_SubGrupo As String = ""

                    st_Status.Text = "Aguarde... Pesquisando SubGrupo do Material Atual."
                    Application.DoEvents()

                    'Código do SubGrupo do Material Atual.
                    Dim Cd_SubGrupo_Atual As String = _
                            Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & Cod_Material, "", "", False)

                    'Verifica se tem códigos de Materiais não podem ser vendidos junto com o SubGrupo do Material Atual,
                    'com do Detalhamento teve informações preenchidas manualmente.
                    For intCnt = 0 To dgv_Detalhamento.RowCount - 1
                        st_Status.Text = "Aguarde... Pesquisando SubGrupo dos Outros Materiais."
                        Application.DoEvents()

                        ' Each grid row costs two queries, one here and one for the rule table, so
                        ' long grids slow this check down linearly.
                        Cd_SubGrupo = _
                        Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & dgv_Detalhamento.Rows(intCnt).Cells("CD_MATERIAL").Value, "", "", False)

                        st_Status.Text = "Aguarde... Pesquisando Regras do SubGrupo."
                        Application.DoEvents()

                        ' Direction matters. The new item's subgroup goes in CD_SUBGRUPO_ITEM and
                        ' the row's subgroup goes in CD_SUBGRUPO. For example, an item in subgroup
                        ' 7 against a row in subgroup 3 matches only a rule stored as (7, 3), not
                        ' (3, 7).
                        Tabela = "SELECT * FROM DBO.TBL_MATERIAIS_SUBGRUPO_REGRAS_VENDA" & _
                                 " WHERE CD_SUBGRUPO_ITEM = " & Cd_SubGrupo_Atual & " AND CD_SUBGRUPO = " & Cd_SubGrupo

                        Call Abrir_Recordset(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, Tabela)

                        Tabela = String.Empty

                        ' The first matching row stops the loop; the message names no row, and the
                        ' recordset is closed before returning False.
                        If .RecordCount > 0 Then
                            Call MsgBox("O Material Atual não pode ser Vendido/Transportado de Acordo com a Regra de Venda do SubGrupo do Material.", MsgBoxStyle.Critical, My.Application.Info.Title)
                            .Close()
                            rst = Nothing
                            Return False
                        End If

                        ' The same Recordset object is reused on every pass, so it must be closed
                        ' before Abrir_Recordset opens it again.
                        .Close()

                    Next

                End With

                rst = Nothing

            End If

            st_Status.Text = "Pronto."

            Return True

        Catch ex As Exception
            ' The function has no Return after the Catch, so after an error it returns False, the
            ' Boolean default, and the item is treated as not allowed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally

        End Try

    End Function

End Class
