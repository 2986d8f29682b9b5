' Loads lookup tables from the CnBanco_Box connection into form-level lists: payment-form
' intervals, entities, and the SitTributaria, ISS, IPI and PIS/COFINS tables. Every loader follows
' the same pattern. It shows a status message and pumps UI messages, then opens a read-only
' client-side ADO recordset in the shared TbPesquisa_Dados field. It copies each row into a fresh
' record object appended to its list, then closes and releases the recordset. The interval loader
' filters by the codes in Lista_Forma_Pagamento, so that list must be filled first. Because all
' loaders share one recordset field, they are meant to run one after another.
Imports System.Windows.Forms
Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads interval rows only for payment forms already in Lista_Forma_Pagamento; if that list is
    ''' empty the method exits and leaves an empty interval list.
    ''' </summary>
    Private Sub Get_Forma_Pagamento_Intervalos()
        Try
            Dim Rec_Forma_Pagamento_Intervalos As New Forma_Pagamento_Intervalos_QE
            ' The list is replaced, not cleared, on every call, so a reload never appends to rows
            ' from an earlier load.
            Lista_Forma_Pagamento_Intervalos = New List(Of Forma_Pagamento_Intervalos_QE)

            TbPesquisa_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Carregando Intervalos Forma Pagamento - PE."
            ' DoEvents lets the status label repaint before the blocking query runs; without it
            ' the message would not show until the load finished.
            Application.DoEvents()

            Dim cSQL As String = String.Empty

            Dim cItens As String = ""

            ' Builds the IN list from the payment-form codes, e.g. codes 3, 8 and 12 give
            ' "3,8,12," and the trailing comma is trimmed below to "3,8,12".
            For Each ItemCli In Lista_Forma_Pagamento

                cItens = cItens & ItemCli.CD_FORMA_PAGAMENTO & ","
            Next

            ' With no codes the query would end in "IN ()", which SQL Server rejects, so the
            ' method returns early; the new recordset is never opened in that case.
            If Len(cItens) = 0 Then Exit Sub

            cItens = Mid(cItens, 1, Len(cItens) - 1)

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                ' 3 is adUseClient: the whole result is fetched to the client, which makes
                ' RecordCount reliable instead of -1.
                .CursorLocation = 3 'CLIENTE Faz bem a navegação 

                cSQL = "SELECT * " &
                       "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_INTERVALOS " &
                       "WHERE CD_FORMA_PAGAMENTO IN (" & cItens & ")"
                ' The connection comes from ActiveConnection, so that argument is blank; 2 is the
                ' cursor type (adOpenDynamic) and 1 is adLockReadOnly, since rows are only read.
                .Open(cSQL, , 2, 1)

                cSQL = String.Empty

                If .RecordCount > 0 Then

                    Do While Not .EOF
                        ' These four columns are read without null checks; a null in any of them
                        ' raises during the assignment and ends the load through the Catch,
                        ' keeping only the rows already added.
                        Rec_Forma_Pagamento_Intervalos.CD_FORMA_PAGAMENTO = .Fields("CD_FORMA_PAGAMENTO").Value
                        Rec_Forma_Pagamento_Intervalos.CD_ITEM = .Fields("CD_ITEM").Value
                        Rec_Forma_Pagamento_Intervalos.NR_DIAS = .Fields("NR_DIAS").Value
                        Rec_Forma_Pagamento_Intervalos.NR_DIAS_LIMITE = .Fields("NR_DIAS_LIMITE").Value

                        Lista_Forma_Pagamento_Intervalos.Add(Rec_Forma_Pagamento_Intervalos)
                        ' A fresh instance is created after each Add so the next row's values are
                        ' written to a new record and never change one already in the list.
                        Rec_Forma_Pagamento_Intervalos = New Forma_Pagamento_Intervalos_QE
                        .MoveNext()
                    Loop

                End If
                .Close()
            End With

            ' Releases the shared recordset field; the next loader creates its own instance rather
            ' than reusing this one.
            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            ' State 1 is adStateOpen; Close is called only when the recordset is open, because
            ' closing an unopened or already closed recordset would raise a second error inside
            ' the handler.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            ' The error is reported with the method name but not rethrown, so the caller carries
            ' on with whatever the list held when the failure occurred.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Loads every row of TBL_ENTIDADES, with no filter, into a fresh Lista_Entidades.
    ''' </summary>
    Private Sub Get_Entidades()
        Try

            Dim Rec_Entidades As New Entidades_QE
            Lista_Entidades = New List(Of Entidades_QE)

            TbPesquisa_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Carregando Entidades - PE."
            Application.DoEvents()

            Dim cSQL As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = 3 'CLIENTE Faz bem a navegação 

                cSQL = "SELECT * " &
                       "FROM DBO.TBL_ENTIDADES"
                .Open(cSQL, , 2, 1)

                cSQL = String.Empty

                If .RecordCount > 0 Then

                    Do While Not .EOF

                        Rec_Entidades.CD_ENTIDADE = .Fields("CD_ENTIDADE").Value
                        Rec_Entidades.CD_CIDADE = .Fields("CD_CIDADE").Value
                        ' The branch code comes from Codigo_Filial, not from the row, so every
                        ' loaded entity is tagged with the current branch.
                        Rec_Entidades.CD_FILIAL = Codigo_Filial
                        Rec_Entidades.DS_ENTIDADE = .Fields("DS_ENTIDADE").Value
                        Rec_Entidades.DS_FANTASIA = .Fields("DS_FANTASIA").Value
                        Rec_Entidades.DS_ENDERECO = .Fields("DS_ENDERECO").Value
                        Rec_Entidades.DS_BAIRRO = .Fields("DS_BAIRRO").Value
                        Rec_Entidades.NR_CEP = .Fields("NR_CEP").Value

                        ' IsNumeric is False both for DBNull and for non-numeric text, so in
                        ' either case the property keeps its default value instead of aborting the
                        ' row.
                        If IsNumeric(.Fields("CD_FRETE").Value) Then
                            Rec_Entidades.CD_FRETE = .Fields("CD_FRETE").Value
                        End If

                        If IsNumeric(.Fields("NR_NUMERO").Value) Then
                            Rec_Entidades.NR_NUMERO = .Fields("NR_NUMERO").Value
                        End If

                        If IsNumeric(.Fields("CD_CARTEIRA").Value) Then
                            Rec_Entidades.CD_CARTEIRA = .Fields("CD_CARTEIRA").Value
                        End If

                        If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) Then
                            Rec_Entidades.CD_FORMA_PAGAMENTO = .Fields("CD_FORMA_PAGAMENTO").Value
                        End If

                        ' Text columns are checked only for null; an empty string is still copied
                        ' as it is.
                        If Not IsDBNull(.Fields("DS_LETRA").Value) Then
                            Rec_Entidades.DS_LETRA = .Fields("DS_LETRA").Value
                        End If

                        If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
                            Rec_Entidades.DS_COMPLEMENTO = .Fields("DS_COMPLEMENTO").Value
                        End If

                        If Not IsDBNull(.Fields("DS_HOME_PAGE").Value) Then
                            Rec_Entidades.DS_HOME_PAGE = .Fields("DS_HOME_PAGE").Value
                        End If

                        If Not IsDBNull(.Fields("DS_EMAIL").Value) Then
                            Rec_Entidades.DS_EMAIL = .Fields("DS_EMAIL").Value
                        End If

                        If Not IsDBNull(.Fields("DS_OBS").Value) Then
                            Rec_Entidades.DS_OBS = .Fields("DS_OBS").Value
                        End If

                        If Not IsDBNull(.Fields("NR_DDD").Value) Then
                            Rec_Entidades.NR_DDD = .Fields("NR_DDD").Value
                        End If

                        If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then
                            Rec_Entidades.NR_TELEFONE = .Fields("NR_TELEFONE").Value
                        End If

                        If Not IsDBNull(.Fields("NR_DDD_FAX").Value) Then
                            Rec_Entidades.NR_DDD_FAX = .Fields("NR_DDD_FAX").Value
                        End If

                        If Not IsDBNull(.Fields("NR_FAX").Value) Then
                            Rec_Entidades.NR_FAX = .Fields("NR_FAX").Value
                        End If

                        If Not IsDBNull(.Fields("NR_DDD_CELULAR").Value) Then
                            Rec_Entidades.NR_DDD_CELULAR = .Fields("NR_DDD_CELULAR").Value
                        End If

                        If Not IsDBNull(.Fields("NR_CELULAR").Value) Then
                            Rec_Entidades.NR_CELULAR = .Fields("NR_CELULAR").Value
                        End If

                        ' The CPF/CNPJ, IE and X_ flag columns are read without checks, so a null
                        ' in any of them stops the load at that row through the Catch.
                        Rec_Entidades.NR_CPFCNPJ = .Fields("NR_CPFCNPJ").Value
                        Rec_Entidades.NR_IE = .Fields("NR_IE").Value
                        Rec_Entidades.X_CLIENTE = .Fields("X_CLIENTE").Value
                        Rec_Entidades.X_FORNECEDOR = .Fields("X_FORNECEDOR").Value
                        Rec_Entidades.X_TRANSPORTADOR = .Fields("X_TRANSPORTADOR").Value
                        Rec_Entidades.X_VENDEDOR = .Fields("X_VENDEDOR").Value
                        Rec_Entidades.X_FUNCIONARIO = .Fields("X_FUNCIONARIO").Value

                        Lista_Entidades.Add(Rec_Entidades)
                        ' Many assignments above are conditional, so starting each row with a new
                        ' object keeps a previous row's e-mail, phone or complement from carrying
                        ' into a row whose column is null.
                        Rec_Entidades = New Entidades_QE
                        .MoveNext()
                    Loop

                End If
                .Close()
            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            ' Same guard as the other loaders: only an open recordset is closed before the error
            ' is reported.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then
                TbPesquisa_Dados.Close()
            End If
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the whole TBL_MATERIAIS_SITTRIBUTARIA table; unlike the entity loader, every column
    ''' here is null-checked, so no row value can end the loop early.
    ''' </summary>
    Private Sub Get_SitTributaria()
        Try

            Dim Rec_SitTributaria As New Materiais_SitTributaria_QE
            Lista_SitTributaria = New List(Of Materiais_SitTributaria_QE)

            TbPesquisa_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Carregando Sit. Tributário - PE."
            Application.DoEvents()

            Dim cSQL As String

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = 3 'CLIENTE Faz bem a navegação 

                cSQL = "SELECT * " &
                       "FROM DBO.TBL_MATERIAIS_SITTRIBUTARIA"
                .Open(cSQL, , 2, 1)

                cSQL = String.Empty

                If .RecordCount > 0 Then

                    Do While Not .EOF

                        ' A null code leaves CD_SITTRIBUTARIA at its default, yet the row is still
                        ' added, so the list can hold records carrying that default code.
                        If Not IsDBNull(.Fields("CD_SITTRIBUTARIA").Value) Then
                            Rec_SitTributaria.CD_SITTRIBUTARIA = .Fields("CD_SITTRIBUTARIA").Value
                        End If

                        If Not IsDBNull(.Fields("DS_SITTRIBUTARIA").Value) Then
                            Rec_SitTributaria.DS_SITTRIBUTARIA = .Fields("DS_SITTRIBUTARIA").Value
                        End If

                        If Not IsDBNull(.Fields("X_SUBSTITUICAO").Value) Then
                            Rec_SitTributaria.X_SUBSTITUICAO = .Fields("X_SUBSTITUICAO").Value
                        End If

                        ' Every row is appended, even one whose three columns are all null, so the
                        ' list count always equals the table's row count.
                        Lista_SitTributaria.Add(Rec_SitTributaria)
                        ' A new object per row keeps a previous row's description or substitution
                        ' flag from surviving into a row where those columns are null.
                        Rec_SitTributaria = New Materiais_SitTributaria_QE
                        .MoveNext()
                    Loop

                End If
                .Close()
            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Loads TBL_MATERIAIS_SITTRIBUTARIA_ISS in full with the same pattern; each of its two columns
    ''' is null-checked.
    ''' </summary>
    Private Sub Get_SitTributaria_ISS()
        Try

            Dim Rec_SitTributaria_ISS As New Materiais_SitTributaria_ISS_QE
            Lista_SitTributaria_ISS = New List(Of Materiais_SitTributaria_ISS_QE)

            TbPesquisa_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Carregando Sit. Tributário ISS - PE."
            Application.DoEvents()

            Dim cSQL As String

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = 3 'CLIENTE Faz bem a navegação 

                cSQL = "SELECT * " &
                       "FROM DBO.TBL_MATERIAIS_SITTRIBUTARIA_ISS"
                .Open(cSQL, , 2, 1)

                cSQL = String.Empty

                If .RecordCount > 0 Then

                    Do While Not .EOF

                        ' A null ISS code leaves the property at its default and the row is still
                        ' appended.
                        If Not IsDBNull(.Fields("CD_SITTRIBUTARIA_ISS").Value) Then
                            Rec_SitTributaria_ISS.CD_SITTRIBUTARIA_ISS = .Fields("CD_SITTRIBUTARIA_ISS").Value
                        End If

                        If Not IsDBNull(.Fields("DS_SITTRIBUTARIA_ISS").Value) Then
                            Rec_SitTributaria_ISS.DS_SITTRIBUTARIA_ISS = .Fields("DS_SITTRIBUTARIA_ISS").Value
                        End If

                        Lista_SitTributaria_ISS.Add(Rec_SitTributaria_ISS)
                        ' Replaced after each Add so a null description in the next row does not
                        ' inherit the previous row's text.
                        Rec_SitTributaria_ISS = New Materiais_SitTributaria_ISS_QE
                        .MoveNext()
                    Loop

                End If
                .Close()
            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            ' Reported without rethrowing, so the ISS list may be partly filled when a later step
            ' runs.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Loads TBL_MATERIAIS_SITTRIBUTARIA_IPI in full into a fresh list, null-checking both columns.
    ''' </summary>
    Private Sub Get_SitTributaria_IPI()
        Try

            Dim Rec_SitTributaria_IPI As New Materiais_SitTributaria_IPI_QE
            Lista_SitTributaria_IPI = New List(Of Materiais_SitTributaria_IPI_QE)

            TbPesquisa_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Carregando Sit. Tributário IPI - PE."
            Application.DoEvents()

            Dim cSQL As String

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = 3 'CLIENTE Faz bem a navegação 

                cSQL = "SELECT * " &
                       "FROM DBO.TBL_MATERIAIS_SITTRIBUTARIA_IPI"
                .Open(cSQL, , 2, 1)

                cSQL = String.Empty

                If .RecordCount > 0 Then

                    Do While Not .EOF

                        ' As in the other tax loaders, a null code leaves a default value while
                        ' the row is still kept.
                        If Not IsDBNull(.Fields("CD_SITTRIBUTARIA_IPI").Value) Then
                            Rec_SitTributaria_IPI.CD_SITTRIBUTARIA_IPI = .Fields("CD_SITTRIBUTARIA_IPI").Value
                        End If

                        If Not IsDBNull(.Fields("DS_SITTRIBUTARIA_IPI").Value) Then
                            Rec_SitTributaria_IPI.DS_SITTRIBUTARIA_IPI = .Fields("DS_SITTRIBUTARIA_IPI").Value
                        End If


                        Lista_SitTributaria_IPI.Add(Rec_SitTributaria_IPI)
                        ' A new instance per row keeps a previous row's code or description from
                        ' carrying into a row where that column is null.
                        Rec_SitTributaria_IPI = New Materiais_SitTributaria_IPI_QE
                        .MoveNext()
                    Loop

                End If
                .Close()
            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Loads TBL_MATERIAIS_SITTRIBUTARIA_PIS_COFINS in full, with each column null-checked.
    ''' </summary>
    Private Sub Get_SitTributaria_PIS_COFINS()
        Try

            Dim Rec_SitTributaria_PIS_COFINS As New Materiais_SitTributaria_PIS_COFINS_QE
            Lista_SitTributaria_PIS_COFINS = New List(Of Materiais_SitTributaria_PIS_COFINS_QE)

            TbPesquisa_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Carregando Sit. Tributário Pis/Cofins - PE."
            Application.DoEvents()

            Dim cSQL As String

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = 3 'CLIENTE Faz bem a navegação 

                cSQL = "SELECT * " &
                       "FROM DBO.TBL_MATERIAIS_SITTRIBUTARIA_PIS_COFINS"
                .Open(cSQL, , 2, 1)

                cSQL = String.Empty

                If .RecordCount > 0 Then

                    Do While Not .EOF

                        ' Null columns leave the property at its default; the record is added
                        ' either way.
                        If Not IsDBNull(.Fields("CD_SITTRIBUTARIA_PIS_COFINS").Value) Then
                            Rec_SitTributaria_PIS_COFINS.CD_SITTRIBUTARIA_PIS_COFINS = .Fields("CD_SITTRIBUTARIA_PIS_COFINS").Value
                        End If

                        If Not IsDBNull(.Fields("DS_SITTRIBUTARIA_PIS_COFINS").Value) Then
                            Rec_SitTributaria_PIS_COFINS.DS_SITTRIBUTARIA_PIS_COFINS = .Fields("DS_SITTRIBUTARIA_PIS_COFINS").Value
                        End If


                        Lista_SitTributaria_PIS_COFINS.Add(Rec_SitTributaria_PIS_COFINS)
                        ' Starts a new record for the next row so null columns stay at their
                        ' defaults instead of showing the previous row's values.
                        Rec_SitTributaria_PIS_COFINS = New Materiais_SitTributaria_PIS_COFINS_QE
                        .MoveNext()
                    Loop

                End If
                .Close()
            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            ' The recordset is closed only if still open, and the failure goes to Trata_Erros
            ' without stopping the caller.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
End Class
