Namespace nMivorio.Configuracoes.ConfiguracaoDosCampos

    ''' <summary>
    ''' The controls of a form, searched through every container: all of them, and the
    ''' configurable ones, which the designer marks with a Tag starting with "tag_".
    ''' </summary>
    Public Class ConfigurarCampos

        Public Const PrefixoCampoConfiguravel As String = "tag_"

        Public ReadOnly Property CamposDoFormulario As New List(Of Control)
        Public ReadOnly Property CamposConfiguraveis As New List(Of Control)

        Public Sub New(ByVal formulario As Control)
            Adicionar(formulario)
        End Sub

        Private Sub Adicionar(ByVal pai As Control)
            For Each controle As Control In pai.Controls
                CamposDoFormulario.Add(controle)
                If controle.Tag IsNot Nothing AndAlso controle.Tag.ToString().StartsWith(PrefixoCampoConfiguravel, StringComparison.OrdinalIgnoreCase) Then
                    CamposConfiguraveis.Add(controle)
                End If
                If controle.HasChildren Then Adicionar(controle)
            Next
        End Sub

    End Class

End Namespace

Namespace nMivorio.Configuracoes.Dados

    ''' <summary>What Habilita_Campo does with the input fields of a form.</summary>
    Public Enum TipoHabilitacao
        Habilita = 1
        Cancela = 2
    End Enum

    ''' <summary>The form button whose state Controla_Botoes sets.</summary>
    Public Enum Gerenciador_de_botoes As Byte
        Btn_Novo = 1
        Btn_Editar = 3
        Btn_Cancelar = 4
    End Enum

End Namespace

Namespace nMivorio.Configuracoes

    ''' <summary>Finds and resets the controls of a form.</summary>
    Public NotInheritable Class Configuracao

        Public Const PrefixoLabelDados As String = "lbl_"
        Public Const PrefixoCabecalho As String = "ed_"

        Private Sub New()
        End Sub

        ''' <summary>The controls of type T inside the container, searched through every nested container.</summary>
        Public Shared Function Obter_Controles(Of T As Control)(ByVal container As Control) As List(Of Control)
            Dim lista As New List(Of Control)
            For Each controle As Control In container.Controls
                If TypeOf controle Is T Then lista.Add(controle)
                If controle.HasChildren Then lista.AddRange(Obter_Controles(Of T)(controle))
            Next
            Return lista
        End Function

        ''' <summary>
        ''' Empties the input controls of the list for a new record: text boxes, combo boxes (a list
        ''' to its first choice), check boxes and the data labels (named lbl_…, also in a status strip); caption labels keep their text, and so do
        ''' the header boxes (named ed_…), which hold what the record belongs to (the customer of a
        ''' comment): the windows read them right after clearing, or empty them themselves.
        ''' </summary>
        Public Shared Sub Formatar_Controles(ByVal controles As List(Of Control))
            For Each controle In controles
                If TypeOf controle Is TextBoxBase Then
                    If Not controle.Name.StartsWith(PrefixoCabecalho, StringComparison.OrdinalIgnoreCase) Then controle.Text = ""
                ElseIf TypeOf controle Is ComboBox Then
                    Dim combo = CType(controle, ComboBox)
                    ' A list (DropDownList) comes back to its first choice, the one a new record
                    ' starts with (frm_Notas_Faturamento saves its first character as a code).
                    combo.SelectedIndex = If(combo.DropDownStyle = ComboBoxStyle.DropDownList AndAlso combo.Items.Count > 0, 0, -1)
                    If combo.DropDownStyle <> ComboBoxStyle.DropDownList Then combo.Text = ""
                ElseIf TypeOf controle Is CheckBox Then
                    CType(controle, CheckBox).Checked = False
                ElseIf TypeOf controle Is Label AndAlso controle.Name.StartsWith(PrefixoLabelDados, StringComparison.OrdinalIgnoreCase) Then
                    controle.Text = ""
                ElseIf TypeOf controle Is ToolStrip Then
                    ' The record's data labels in a status strip (who made it and when, who authorised it).
                    For Each item As ToolStripItem In CType(controle, ToolStrip).Items
                        If TypeOf item Is ToolStripStatusLabel AndAlso item.Name.StartsWith(PrefixoLabelDados, StringComparison.OrdinalIgnoreCase) Then item.Text = ""
                    Next
                End If
            Next
        End Sub

    End Class

End Namespace
