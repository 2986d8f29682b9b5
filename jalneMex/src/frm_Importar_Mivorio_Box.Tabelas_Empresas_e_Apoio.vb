' Reads reference tables from the Box connection (CnBanco_Box) into form-level lists: material
' units, item types, material subgroups, vehicles and note series. Each loader follows the same
' path: it replaces its target list, shows a status message, opens the shared form field
' TbPesquisa_Dados on a SELECT, builds one object per row and adds it, then closes the recordset
' and clears the field. On any exception the loader closes the recordset if it is open and reports
' through Trata_Erros, so the list may be left partly filled. A separate routine makes sure the
' document type 'ENTRADAS IMPORTACAO QE' exists on the main connection (Variaveis.CnBanco) and
' keeps its code in Cod_Tipo_Documento_Entrada.
Imports nMivorio.Framework.Arquivos

Imports System.Data.SqlClient


Imports ADODB


Imports nMivorio.Framework.Connection

Imports QS = QS_Classes.QS_Classes


Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

#Region "BOX: Tabelas Empresas"

#Region "Aux End Box: Empresas"


#End Region

#Region "Materiais"



#End Region


#Region "Produtos e Materiais"

    ''' <summary>
    ''' Fills Lista_Produtos_Unidade with one Materiais_QE_Unidade per row of TBL_MATERIAIS_UNIDADE.
    ''' The list is rebuilt on every call, so an empty table yields an empty list rather than the
    ''' previous contents.
    ''' </summary>
    Private Sub Get_Materiais_Unidades()
        Try

            Dim Obj As New Materiais_QE_Unidade
            ' Creating a new list here keeps repeated calls from appending duplicates to the
            ' earlier result.
            Lista_Produtos_Unidade = New List(Of Materiais_QE_Unidade)
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando Unidades - PE."
            ' DoEvents lets the status bar repaint before the query blocks the UI thread.
            Application.DoEvents()

            Dim sql As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                ' A client-side cursor makes ADO fetch the whole result, so RecordCount holds the
                ' real row count that the check below relies on; with this setting ADO serves a
                ' static cursor even though a dynamic one is requested.
                .CursorLocation = CursorLocationEnum.adUseClient

                sql = "SELECT * FROM DBO.TBL_MATERIAIS_UNIDADE"
                ' Type.Missing for the connection argument keeps the ActiveConnection set just
                ' above.
                .Open(sql, Type.Missing, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sql = String.Empty

                ' When the table is empty the loop is skipped and the list stays empty.
                If .RecordCount > 0 Then

                    While Not .EOF

                        ' These three columns are read without a DBNull check, unlike the optional
                        ' ones below.
                        Obj.CD_UNIDADE = .Fields.Item("CD_UNIDADE").Value
                        Obj.DS_UNIDADE = .Fields.Item("DS_UNIDADE").Value
                        Obj.DS_ABREVIATURA = .Fields.Item("DS_ABREVIATURA").Value

                        ' Optional columns are copied only when not NULL; otherwise the property
                        ' keeps the default it had on the freshly created object.
                        If Not IsDBNull(.Fields.Item("DS_OBS").Value) Then
                            Obj.DS_OBS = .Fields.Item("DS_OBS").Value
                        End If

                        If Not IsDBNull(.Fields.Item("DS_UNIDADE_CTE").Value) Then
                            Obj.DS_UNIDADE_CTE = .Fields.Item("DS_UNIDADE_CTE").Value
                        End If

                        If Not IsDBNull(.Fields.Item("NR_DOSAGEM").Value) Then
                            Obj.NR_DOSAGEM = .Fields.Item("NR_DOSAGEM").Value
                        End If

                        If Not IsDBNull(.Fields.Item("NR_CAPACIDADE").Value) Then
                            Obj.NR_CAPACIDADE = .Fields.Item("NR_CAPACIDADE").Value
                        End If

                        If Not IsDBNull(.Fields.Item("NR_FATOR_CONVERSAO").Value) Then
                            Obj.NR_FATOR_CONVERSAO = .Fields.Item("NR_FATOR_CONVERSAO").Value
                        End If

                        If Not IsDBNull(.Fields.Item("AL_PIS").Value) Then
                            Obj.AL_PIS = .Fields.Item("AL_PIS").Value
                        End If

                        If Not IsDBNull(.Fields.Item("AL_COFINS").Value) Then
                            Obj.AL_COFINS = .Fields.Item("AL_COFINS").Value
                        End If

                        If Not IsDBNull(.Fields.Item("X_INTEIRA").Value) Then
                            Obj.X_INTEIRA = .Fields.Item("X_INTEIRA").Value
                        End If

                        Lista_Produtos_Unidade.Add(Obj)
                        ' A new object per row also resets the optional fields, so a NULL in this
                        ' row never carries over a value from the previous row.
                        Obj = New Materiais_QE_Unidade

                        ' Without MoveNext, EOF would never become true and the loop would not
                        ' end.
                        .MoveNext()

                    End While

                End If

                .Close()
            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            ' State 1 is adStateOpen; the check avoids calling Close on a recordset whose Open
            ' failed.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            ' The current method's name is added to the message so the error report shows which
            ' loader failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Fills Lista_Produtos_Tipo_Item from TBL_MATERIAIS_TIPO_ITEM, copying only the code and
    ''' description of each row. Its steps, cursor setup and error handling follow
    ''' Get_Materiais_Unidades.
    ''' </summary>
    Private Sub Get_Materiais_Tipo_Item()
        Try

            Dim Obj As New Materiais_QE_Tipo_Item
            Lista_Produtos_Tipo_Item = New List(Of Materiais_QE_Tipo_Item)
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando Unidades - PE."
            Application.DoEvents()

            Dim sql As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient

                sql = "SELECT * FROM DBO.TBL_MATERIAIS_TIPO_ITEM"
                .Open(sql, Type.Missing, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sql = String.Empty

                ' An empty table leaves Lista_Produtos_Tipo_Item as a new empty list.
                If .RecordCount > 0 Then

                    While Not .EOF

                        Obj.CD_TIPOITEM = .Fields.Item("CD_TIPOITEM").Value
                        Obj.DS_TIPOITEM = .Fields.Item("DS_TIPOITEM").Value

                        Lista_Produtos_Tipo_Item.Add(Obj)
                        ' A fresh object is taken after each Add so each row gets its own
                        ' instance.
                        Obj = New Materiais_QE_Tipo_Item

                        .MoveNext()

                    End While

                End If

                .Close()
            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Fills Lista_Produtos_SubGrupos from TBL_MATERIAIS_SUBGRUPO. Each subgroup keeps its
    ''' CD_GRUPO, so callers can link it to its group.
    ''' </summary>
    Private Sub Get_Materiais_SubGrupo()
        Try

            Dim Obj As New Materiais_QE_SubGrupo
            Lista_Produtos_SubGrupos = New List(Of Materiais_QE_SubGrupo)
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando SubGrupos - PE."
            Application.DoEvents()

            Dim sql As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient

                sql = "SELECT * FROM DBO.TBL_MATERIAIS_SUBGRUPO"
                .Open(sql, Type.Missing, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sql = String.Empty

                If .RecordCount > 0 Then

                    While Not .EOF

                        Obj.CD_SUBGRUPO = .Fields.Item("CD_SUBGRUPO").Value
                        Obj.CD_GRUPO = .Fields.Item("CD_GRUPO").Value
                        ' The source columns CD_NATUREZA_DUF and CD_NATUREZA_FUF are stored in
                        ' properties with other names, CD_CME_DUF and CD_CME_FUF; a change to one
                        ' side must keep this mapping.
                        If Not IsDBNull(.Fields.Item("CD_NATUREZA_DUF").Value) Then
                            Obj.CD_CME_DUF = .Fields.Item("CD_NATUREZA_DUF").Value
                        End If
                        If Not IsDBNull(.Fields.Item("CD_NATUREZA_FUF").Value) Then
                            Obj.CD_CME_FUF = .Fields.Item("CD_NATUREZA_FUF").Value
                        End If

                        ' DS_SUBGRUPO is read without a NULL check, while DS_OBS below is
                        ' optional.
                        Obj.DS_SUBGRUPO = .Fields.Item("DS_SUBGRUPO").Value

                        If Not IsDBNull(.Fields.Item("DS_OBS").Value) Then
                            Obj.DS_OBS = .Fields.Item("DS_OBS").Value
                        End If

                        Lista_Produtos_SubGrupos.Add(Obj)
                        Obj = New Materiais_QE_SubGrupo

                        .MoveNext()

                    End While

                End If

                .Close()
            End With

            TbPesquisa_Dados = Nothing


        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub


#End Region

#Region "Transportadoras"

    ''' <summary>
    ''' Fills Lista_Veiculos from TBL_ENTIDADES_VEICULOS. Only code and description are required;
    ''' transporter, driver, plate, plate state and ANTT number are copied when present.
    ''' </summary>
    Private Sub Get_Veiculos()
        Try

            Dim Obj As New Veiculos_QE
            Lista_Veiculos = New List(Of Veiculos_QE)
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando Veículos - PE."
            Application.DoEvents()

            Dim sql As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient

                sql = "SELECT * FROM DBO.TBL_ENTIDADES_VEICULOS"
                .Open(sql, Type.Missing, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sql = String.Empty

                If .RecordCount > 0 Then

                    While Not .EOF

                        Obj.CD_VEICULO = .Fields.Item("CD_VEICULO").Value
                        Obj.DS_VEICULO = .Fields.Item("DS_VEICULO").Value

                        ' A vehicle with NULL CD_TRANSPORTADOR keeps the property default, so
                        ' callers cannot assume every vehicle is linked to a transporter.
                        If Not IsDBNull(.Fields.Item("CD_TRANSPORTADOR").Value) Then
                            Obj.CD_TRANSPORTADOR = .Fields.Item("CD_TRANSPORTADOR").Value
                        End If

                        If Not IsDBNull(.Fields.Item("DS_MOTORISTA").Value) Then
                            Obj.DS_MOTORISTA = .Fields.Item("DS_MOTORISTA").Value
                        End If

                        If Not IsDBNull(.Fields.Item("NR_PLACA").Value) Then
                            Obj.NR_PLACA = .Fields.Item("NR_PLACA").Value
                        End If

                        If Not IsDBNull(.Fields.Item("CD_UF_PLACA").Value) Then
                            Obj.CD_UF_PLACA = .Fields.Item("CD_UF_PLACA").Value
                        End If

                        If Not IsDBNull(.Fields.Item("NR_ANTT").Value) Then
                            Obj.NR_ANTT = .Fields.Item("NR_ANTT").Value
                        End If

                        Lista_Veiculos.Add(Obj)
                        Obj = New Veiculos_QE

                        .MoveNext()

                    End While

                End If

                .Close()
            End With

            TbPesquisa_Dados = Nothing


        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

#End Region

#Region "Clientes"



#End Region

#Region "Fornecedores"


#End Region

#Region "Funcionarios"


#End Region

#Region "Comandas"


#End Region

#Region "Cobradores"


#End Region

#Region "Consumidores"


#End Region

#Region "Serie NF"

    ''' <summary>
    ''' Fills Lista_Serie_NF from TBL_EMPRESAS_SERIE_NOTAS. Company and branch come from the form
    ''' rather than from the table, so Codigo_Empresa and Codigo_Filial must hold their values
    ''' before this runs.
    ''' </summary>
    Private Sub Get_Serie_NF()
        Try

            Dim Obj As New Serie_NF_QE
            Lista_Serie_NF = New List(Of Serie_NF_QE)
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando Série NF - PE."
            Application.DoEvents()

            Dim sql As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient

                sql = "SELECT * FROM DBO.TBL_EMPRESAS_SERIE_NOTAS"
                .Open(sql, Type.Missing, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sql = String.Empty

                If .RecordCount > 0 Then

                    While Not .EOF

                        Obj.CD_SERIE = .Fields.Item("CD_SERIE").Value
                        Obj.DS_SERIE = .Fields.Item("DS_SERIE").Value

                        ' Every series read in one call gets the same company and branch codes,
                        ' whatever the source rows hold.
                        Obj.CD_EMPRESA = Codigo_Empresa
                        Obj.CD_FILIAL = Codigo_Filial

                        If Not IsDBNull(.Fields.Item("DS_SPED").Value) Then
                            Obj.DS_SPED = .Fields.Item("DS_SPED").Value
                        End If

                        If Not IsDBNull(.Fields.Item("DS_ESPECIE_NF").Value) Then
                            Obj.DS_ESPECIE_NF = .Fields.Item("DS_ESPECIE_NF").Value
                        End If

                        ' NR_ULTIMA_NOTA is copied only when present; for a NULL it keeps the
                        ' default of the new Serie_NF_QE.
                        If Not IsDBNull(.Fields.Item("NR_ULTIMA_NOTA").Value) Then
                            Obj.NR_ULTIMA_NOTA = .Fields.Item("NR_ULTIMA_NOTA").Value
                        End If

                        If Not IsDBNull(.Fields.Item("NR_SERIE_DANFE").Value) Then
                            Obj.NR_SERIE_DANFE = .Fields.Item("NR_SERIE_DANFE").Value
                        End If

                        If Not IsDBNull(.Fields.Item("NR_LOTE_NFSE").Value) Then
                            Obj.NR_LOTE_NFSE = .Fields.Item("NR_LOTE_NFSE").Value
                        End If

                        Lista_Serie_NF.Add(Obj)
                        Obj = New Serie_NF_QE

                        .MoveNext()

                    End While

                End If

                .Close()
            End With

            TbPesquisa_Dados = Nothing


        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

#End Region

#End Region

#Region "BOX: Tabelas Apoio"

    ''' <summary>
    ''' Ensures the main database has the entry document type 'ENTRADAS IMPORTACAO QE' and leaves
    ''' its code in Cod_Tipo_Documento_Entrada. A second run finds the existing row and inserts
    ''' nothing.
    ''' </summary>
    Private Sub Gravar_Tipo_Documento_Entrada_QE()
        Try
            Variaveis.st_Status.Text = "Aguarde... Gravando Notas Emitidas."
            Application.DoEvents()

            ' Looks up the code by its exact description on the main connection, not on
            ' CnBanco_Box.
            Cod_Tipo_Documento_Entrada = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_TIPODOCUMENTO", "TBL_TIPO_DOCUMENTOS",
                                                                          "DS_TIPODOCUMENTO = 'ENTRADAS IMPORTACAO QE'", "")
            ' Any non-numeric result, such as an empty value when no row matches, is treated as
            ' missing and leads to the insert.
            If Not IsNumeric(Cod_Tipo_Documento_Entrada) Then

                Variaveis.st_Status.Text = "Aguarde... Gravando Notas Emitidas."
                Application.DoEvents()

                ' The new row gets CD_OPERACAO = 1, and its key is left for the database to
                ' assign.
                Variaveis.CnBanco.Execute("INSERT INTO DBO.TBL_TIPO_DOCUMENTOS (DS_TIPODOCUMENTO,			CD_OPERACAO)" &
                    "VALUES								('ENTRADAS IMPORTACAO QE', 1)")

                ' Reads back the key generated for the row just inserted so
                ' Cod_Tipo_Documento_Entrada is set on both paths.
                Cod_Tipo_Documento_Entrada = Funcoes.Busca_Identity("TBL_TIPO_DOCUMENTOS")

            End If

        Catch ex As Exception
            ' If the lookup, insert or key read fails, the error is only reported, and
            ' Cod_Tipo_Documento_Entrada keeps whatever value it had before that step.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub


#End Region


End Class
