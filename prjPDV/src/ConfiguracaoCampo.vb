' Maps rows of TBL_CONFIGURACOES_CAMPOS to ConfiguracaoCampo objects through ADODB recordsets
' opened on the shared connection ConexaoBd.CnBanco. CarregarCampo fetches the row for one
' company, form and field name, and CarregarCampos fetches every row for a company and form. Both
' build the SQL by concatenation, passing the company code through CLng and doubling single quotes
' in text values, and both map DBNull column by column to defaults. Errors are handed to
' Trata_Erros, and the caller gets Nothing. Finally closes the recordset on every path.
Imports System.Data.SqlClient
Imports System.Reflection
Imports ADODB
Imports jalneMex.Arquivos_Diversos
Imports jalneMex.Arquivos_Textos
Imports nMivorio.Tools

Public Class ConfiguracaoCampo
    Public Property Cd_Id As UInt32
    Public Property Cd_Empresa As UInt32
    Public Property Ds_Form_Pesquisa As String
    Public Property Ds_Campo_Name As String
    Public Property Ds_Campo_Text As String
    Public Property Ds_Tag_Campo As String
    Public Property Ds_Tipo_Campo As String
    Public Property Nr_Campos As UInt32
    Public Property X_Enable As Boolean
    ''' <summary>
    ''' A null NR_TABINDEX stays Nothing in CarregarCampo, but CarregarCampos stores 0, which
    ''' arrives here as the string "0".
    ''' </summary>
    Public Property Nr_TabIndex As String = Nothing
    Public Property Nr_Versao As String = Nothing
    ''' <summary>
    ''' A null DT_ATUALIZACAO leaves the default Date, so ToString then shows year 0001.
    ''' </summary>
    Public Property Dt_Atualizacao As Date

    ''' <summary>
    ''' Returns only the current row after Open, which is the first match, so duplicate rows are
    ''' ignored. A non-numeric CdEmpresa makes CLng throw, and the general Catch then turns that
    ''' into Nothing.
    ''' </summary>
    Public Function CarregarCampo(CdEmpresa As String, DsFormPesquisa As String, DsCampoName As String) As ConfiguracaoCampo
        Dim RsConfiguracaoCampos As New ADODB.Recordset
        Dim CmTexto As String = String.Empty

        Try

            ' State 1 is adStateOpen. A freshly created recordset is closed, so this only guards
            ' reuse.
            If RsConfiguracaoCampos.State = 1 Then RsConfiguracaoCampos.Close()
            RsConfiguracaoCampos.ActiveConnection = ConexaoBd.CnBanco
            ' A client-side cursor gives a real RecordCount, which the check below relies on. Some
            ' server-side cursors report -1 instead.
            RsConfiguracaoCampos.CursorLocation = CursorLocationEnum.adUseClient

            ' For example, CdEmpresa "007" becomes 7 and the form name O'Brien becomes 'O''Brien'.
            ' The three conditions are joined by AND.
            CmTexto = "SELECT * FROM TBL_CONFIGURACOES_CAMPOS WHERE ((CD_EMPRESA = " + CStr(CLng(CdEmpresa)) + ") AND (DS_FORM_PESQUISA = '" + Replace(DsFormPesquisa, "'", "''") + "') AND (DS_CAMPO_NAME = '" + Replace(DsCampoName, "'", "''") + "'))"
            RsConfiguracaoCampos.Open(CmTexto, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            ' With no match, control falls through to Return Nothing, the same result as an error,
            ' so callers cannot tell the two apart.
            If RsConfiguracaoCampos.RecordCount > 0 Then

                ' The defaults are 0 for numbers, "" for text, True for X_Enable and Nothing for
                ' tab index, version and date. The Object values are converted at run time, so a
                ' negative or non-numeric value in a UInt32 column throws and ends in the Catch.
                Return New ConfiguracaoCampo With {
                        .Cd_Id = If(IsDBNull(RsConfiguracaoCampos.Fields("CD_ID").Value), 0, RsConfiguracaoCampos.Fields("CD_ID").Value),
                        .Cd_Empresa = If(IsDBNull(RsConfiguracaoCampos.Fields("CD_EMPRESA").Value), 0, RsConfiguracaoCampos.Fields("CD_EMPRESA").Value),
                        .Ds_Form_Pesquisa = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_FORM_PESQUISA").Value), "", RsConfiguracaoCampos.Fields("DS_FORM_PESQUISA").Value),
                        .Ds_Campo_Name = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_CAMPO_NAME").Value), "", RsConfiguracaoCampos.Fields("DS_CAMPO_NAME").Value),
                        .Ds_Campo_Text = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_CAMPO_TEXT").Value), "", RsConfiguracaoCampos.Fields("DS_CAMPO_TEXT").Value),
                        .Ds_Tag_Campo = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_TAG_CAMPO").Value), "", RsConfiguracaoCampos.Fields("DS_TAG_CAMPO").Value),
                        .Ds_Tipo_Campo = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_TIPO_CAMPO").Value), "", RsConfiguracaoCampos.Fields("DS_TIPO_CAMPO").Value),
                        .Nr_Campos = If(IsDBNull(RsConfiguracaoCampos.Fields("NR_CAMPOS").Value), 0, RsConfiguracaoCampos.Fields("NR_CAMPOS").Value),
                        .X_Enable = If(IsDBNull(RsConfiguracaoCampos.Fields("X_ENABLE").Value), True, RsConfiguracaoCampos.Fields("X_ENABLE").Value),
                        .Nr_TabIndex = If(IsDBNull(RsConfiguracaoCampos.Fields("NR_TABINDEX").Value), Nothing, RsConfiguracaoCampos.Fields("NR_TABINDEX").Value),
                        .Nr_Versao = If(IsDBNull(RsConfiguracaoCampos.Fields("NR_VERSAO").Value), Nothing, RsConfiguracaoCampos.Fields("NR_VERSAO").Value),
                        .Dt_Atualizacao = If(IsDBNull(RsConfiguracaoCampos.Fields("DT_ATUALIZACAO").Value), Nothing, RsConfiguracaoCampos.Fields("DT_ATUALIZACAO").Value)
                        }

            End If
            Return Nothing

        Catch ex As NullReferenceException
            ' The message adds the running method's name, and the class name is passed separately
            ' for the error handler.
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.GetType().Name, Nothing)
            Return Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.GetType().Name, Nothing)
            Return Nothing
        Finally
            ' Finally runs even after the Return inside Try, so the recordset is closed before the
            ' result reaches the caller.
            CmTexto = String.Empty
            If RsConfiguracaoCampos.State = 1 Then RsConfiguracaoCampos.Close()
            RsConfiguracaoCampos = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty list when no rows match. Because the list is created
    ''' before the loop, an exception partway through returns the rows already read.
    ''' </summary>
    Public Function CarregarCampos(CdEmpresa As String, DsFormPesquisa As String) As List(Of ConfiguracaoCampo)
        Dim RsConfiguracaoCampos As New ADODB.Recordset
        Dim CmTexto As String = String.Empty
        Dim odados As List(Of ConfiguracaoCampo) = Nothing

        Try

            If RsConfiguracaoCampos.State = 1 Then RsConfiguracaoCampos.Close()
            RsConfiguracaoCampos.ActiveConnection = ConexaoBd.CnBanco
            RsConfiguracaoCampos.CursorLocation = CursorLocationEnum.adUseClient

            CmTexto = "SELECT * FROM TBL_CONFIGURACOES_CAMPOS WHERE ((CD_EMPRESA = " + CStr(CLng(CdEmpresa)) + ") AND (DS_FORM_PESQUISA = '" + Replace(DsFormPesquisa, "'", "''") + "'))"
            ' The connection argument is the one assigned just above, so both methods query the
            ' same database.
            RsConfiguracaoCampos.Open(CmTexto, RsConfiguracaoCampos.ActiveConnection, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            With RsConfiguracaoCampos
                If .RecordCount > 0 Then
                    odados = New List(Of ConfiguracaoCampo)
                    Do While Not .EOF
                        ' Uses the same mapping as CarregarCampo, except that a null NR_TABINDEX
                        ' becomes 0 instead of Nothing.
                        odados.Add(New ConfiguracaoCampo With {
                            .Cd_Id = If(IsDBNull(RsConfiguracaoCampos.Fields("CD_ID").Value), 0, RsConfiguracaoCampos.Fields("CD_ID").Value),
                            .Cd_Empresa = If(IsDBNull(RsConfiguracaoCampos.Fields("CD_EMPRESA").Value), 0, RsConfiguracaoCampos.Fields("CD_EMPRESA").Value),
                            .Ds_Form_Pesquisa = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_FORM_PESQUISA").Value), "", RsConfiguracaoCampos.Fields("DS_FORM_PESQUISA").Value),
                            .Ds_Campo_Name = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_CAMPO_NAME").Value), "", RsConfiguracaoCampos.Fields("DS_CAMPO_NAME").Value),
                            .Ds_Campo_Text = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_CAMPO_TEXT").Value), "", RsConfiguracaoCampos.Fields("DS_CAMPO_TEXT").Value),
                            .Ds_Tag_Campo = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_TAG_CAMPO").Value), "", RsConfiguracaoCampos.Fields("DS_TAG_CAMPO").Value),
                            .Ds_Tipo_Campo = If(IsDBNull(RsConfiguracaoCampos.Fields("DS_TIPO_CAMPO").Value), "", RsConfiguracaoCampos.Fields("DS_TIPO_CAMPO").Value),
                            .Nr_Campos = If(IsDBNull(RsConfiguracaoCampos.Fields("NR_CAMPOS").Value), 0, RsConfiguracaoCampos.Fields("NR_CAMPOS").Value),
                            .X_Enable = If(IsDBNull(RsConfiguracaoCampos.Fields("X_ENABLE").Value), True, RsConfiguracaoCampos.Fields("X_ENABLE").Value),
                            .Nr_TabIndex = If(IsDBNull(RsConfiguracaoCampos.Fields("NR_TABINDEX").Value), 0, RsConfiguracaoCampos.Fields("NR_TABINDEX").Value),
                            .Nr_Versao = If(IsDBNull(RsConfiguracaoCampos.Fields("NR_VERSAO").Value), Nothing, RsConfiguracaoCampos.Fields("NR_VERSAO").Value),
                            .Dt_Atualizacao = If(IsDBNull(RsConfiguracaoCampos.Fields("DT_ATUALIZACAO").Value), Nothing, RsConfiguracaoCampos.Fields("DT_ATUALIZACAO").Value)
                            })
                        ' Without MoveNext, EOF never becomes True and the loop would add the same
                        ' row forever.
                        .MoveNext()
                    Loop
                End If
            End With

        Catch ex As NullReferenceException
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.GetType().Name, Nothing)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.GetType().Name, Nothing)
        Finally
            CmTexto = String.Empty
            If RsConfiguracaoCampos.State = 1 Then RsConfiguracaoCampos.Close()
            RsConfiguracaoCampos = Nothing
        End Try

        ' The return sits after the Try block, so the error paths reach it too, with Nothing or a
        ' partial list.
        Return odados
    End Function

    Public Overrides Function ToString() As String
        ' Nr_Campos is left out of the text. Null tab index and version print as empty.
        Return String.Format("Id {0}, Empresa {1}, Formulário {2}, Nome do Campo {3}, Texto {4}, Tag {5}, Tipo {6}, Habilitado {7}, TabIndex {8}, Versão {9}, Data de Atualização {10}.", Cd_Id, Cd_Empresa, Ds_Form_Pesquisa, Ds_Campo_Name, Ds_Campo_Text, Ds_Tag_Campo, Ds_Tipo_Campo, X_Enable, Nr_TabIndex, Nr_Versao, Dt_Atualizacao)
    End Function

    ''' <summary>
    ''' Equal field name and tab index give equal hashes, and an empty name and Nothing tab index
    ''' give 0. Equals is not overridden here, so equality stays by reference and this hash only
    ''' affects hashed lookups.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Dim hashText As Integer = If(String.IsNullOrEmpty(Ds_Campo_Name), 0, Ds_Campo_Name.GetHashCode())
        Dim hashCode As Integer = If(Nr_TabIndex Is Nothing, 0, Nr_TabIndex.GetHashCode())
        Return hashText Xor hashCode
    End Function

End Class
