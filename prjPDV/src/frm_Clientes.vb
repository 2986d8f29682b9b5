' Declares the client form's controls as Friend WithEvents fields of the partial frm_Clientes
' class. Handlers in other parts of the class can therefore bind to these controls with Handles
' clauses. Two plain fields hold extra form state. The fields are only declared here. Each one is
' Nothing until a control is assigned to it, so it must be assigned before any handler or other
' code uses it.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets any code in the same assembly read and set these controls directly. WithEvents
    ''' ties Handles clauses to the field itself. Assigning a new control to a field moves its bound
    ''' handlers to that control, and setting it to Nothing detaches them.
    ''' </summary>
    Friend WithEvents cmb_ContruinteICMSRegimeEspecial As System.Windows.Forms.ComboBox
    Friend WithEvents Label137 As System.Windows.Forms.Label
    ''' <summary>
    ''' The birthday is kept in a TextBox, not a date picker, so it is plain text here. Any check or
    ''' parsing of the date is left to the code that reads it.
    ''' </summary>
    Friend WithEvents txt_DtAniversario As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Despite the btn_ prefix, this field and the other btn_ fields typed ToolStripMenuItem are
    ''' menu entries, not Buttons. Code that picks controls by the btn_ prefix and casts them to
    ''' Button would fail on these.
    ''' </summary>
    Friend WithEvents btn_Localicacao_Mapa_OnLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Detalhamento_Comentarios As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label138 As System.Windows.Forms.Label
    Friend WithEvents cmb_Permite_Gerar_Remessa_Boleto As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Vendedor_Indicador_Venda As System.Windows.Forms.Label
    Friend WithEvents btn_Indicador_Venda As System.Windows.Forms.Button
    Friend WithEvents Label139 As System.Windows.Forms.Label
    Friend WithEvents txt_Vendedor_Indicador_Venda As System.Windows.Forms.TextBox
    Friend WithEvents Label140 As System.Windows.Forms.Label
    ''' <summary>
    ''' The purchase periodicity is held as text. A number has to be parsed from it wherever it is
    ''' used.
    ''' </summary>
    Friend WithEvents txt_NrPeriodicidade_Compras As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The order of these fields has no effect on layout. Whether the e-mail boxes sit inside
    ''' gb_Email, and their tab order, depend on the container each control is added to and its own
    ''' properties, not on where it is declared.
    ''' </summary>
    Friend WithEvents gb_Email As System.Windows.Forms.GroupBox
    Friend WithEvents Label143 As System.Windows.Forms.Label
    Friend WithEvents txt_Email_Boletos As System.Windows.Forms.TextBox
    Friend WithEvents Label142 As System.Windows.Forms.Label
    Friend WithEvents txt_Email_Pedidos As System.Windows.Forms.TextBox
    Friend WithEvents Label141 As System.Windows.Forms.Label
    Friend WithEvents txt_Email_Orcamentos As System.Windows.Forms.TextBox
    Friend WithEvents btn_Equipamentos_Autorizados As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_SRF As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_Importar_Cadastro_Receita_Federal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Importar_Cadastro_Sefaz_RS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_NrRegistro_Internacional As System.Windows.Forms.TextBox
    Friend WithEvents Label144 As System.Windows.Forms.Label
    ''' <summary>
    ''' The numbered panels are layout containers. A control's position and visibility follow the
    ''' panel that holds it.
    ''' </summary>
    Friend WithEvents Panel51 As System.Windows.Forms.Panel
    Friend WithEvents Panel50 As System.Windows.Forms.Panel
    Friend WithEvents Panel49 As System.Windows.Forms.Panel
    Friend WithEvents Panel48 As System.Windows.Forms.Panel
    Friend WithEvents Panel47 As System.Windows.Forms.Panel
    Friend WithEvents Panel46 As System.Windows.Forms.Panel
    Friend WithEvents Panel45 As System.Windows.Forms.Panel
    Friend WithEvents Panel44 As System.Windows.Forms.Panel
    Friend WithEvents Panel43 As System.Windows.Forms.Panel
    Friend WithEvents Panel42 As System.Windows.Forms.Panel
    Friend WithEvents Panel41 As System.Windows.Forms.Panel
    Friend WithEvents Panel40 As System.Windows.Forms.Panel
    Friend WithEvents Panel39 As System.Windows.Forms.Panel
    Friend WithEvents Panel38 As System.Windows.Forms.Panel
    Friend WithEvents Panel37 As System.Windows.Forms.Panel
    Friend WithEvents Panel36 As System.Windows.Forms.Panel
    Friend WithEvents Panel35 As System.Windows.Forms.Panel
    Friend WithEvents Panel34 As System.Windows.Forms.Panel
    Friend WithEvents Panel33 As System.Windows.Forms.Panel
    Friend WithEvents Panel32 As System.Windows.Forms.Panel
    Friend WithEvents Panel31 As System.Windows.Forms.Panel
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' lay_Produto is a Panel like the numbered ones despite its lay_ prefix. Its position and
    ''' visibility carry over to the controls it holds in the same way.
    ''' </summary>
    Friend WithEvents lay_Produto As System.Windows.Forms.Panel
    Friend WithEvents Panel58 As System.Windows.Forms.Panel
    Friend WithEvents Panel57 As System.Windows.Forms.Panel
    Friend WithEvents pnl_Dados_Padrao As System.Windows.Forms.Panel
    Friend WithEvents Panel55 As System.Windows.Forms.Panel
    Friend WithEvents Panel54 As System.Windows.Forms.Panel
    Friend WithEvents Panel53 As System.Windows.Forms.Panel
    Friend WithEvents Panel52 As System.Windows.Forms.Panel
    Friend WithEvents btn_Pessoas_Autorizadas_Crediario As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_Convenio As System.Windows.Forms.Label
    Friend WithEvents btn_Convenio As System.Windows.Forms.Button
    Friend WithEvents Label146 As System.Windows.Forms.Label
    Friend WithEvents txt_Convenio As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Both pnl_Convenio and gb_Convenio are containers. Hiding or disabling either one also hides
    ''' or disables every control placed inside it.
    ''' </summary>
    Friend WithEvents pnl_Convenio As System.Windows.Forms.Panel
    Friend WithEvents gb_Convenio As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Unlike the txt_ fields, this TextBox carries an ed_ prefix. Any code that finds controls by
    ''' name prefix will treat it differently.
    ''' </summary>
    Friend WithEvents ed_Vl_Credito_Utilizado As System.Windows.Forms.TextBox
    Friend WithEvents Label163 As System.Windows.Forms.Label
    Friend WithEvents Label147 As System.Windows.Forms.Label
    ''' <summary>
    ''' The credit limit date is stored as text, just like the birthday field.
    ''' </summary>
    Friend WithEvents txt_DtLimite_Credito As System.Windows.Forms.TextBox
    Friend WithEvents txt_Empresa_Convenio As System.Windows.Forms.TextBox
    Friend WithEvents Label153 As System.Windows.Forms.Label
    Friend WithEvents btn_Empresa_Convenio As System.Windows.Forms.Button
    Friend WithEvents lbl_Empresa_Convenio As System.Windows.Forms.Label
    ''' <summary>
    ''' The credit limit amount is text, so it must be parsed before any arithmetic. The amount of
    ''' credit already used lives in the separate ed_Vl_Credito_Utilizado box, and nothing here
    ''' links the two values.
    ''' </summary>
    Friend WithEvents txt_VlLimite_Credito As System.Windows.Forms.TextBox
    Friend WithEvents Label160 As System.Windows.Forms.Label
    Friend WithEvents btn_Tabela_Preco_Filial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label145 As System.Windows.Forms.Label
    ''' <summary>
    ''' The salesperson commission percentage is text as well. It has to be converted to a number
    ''' before use.
    ''' </summary>
    Friend WithEvents txt_PrComissaoVendedor As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Public and False by default. It stays False unless a caller or this class sets it.
    ''' </summary>
    Public X_ESTRANGEIRA As Boolean

    ''' <summary>
    ''' This is a String, not a Form, despite the frm_ prefix. It holds a value and not a window
    ''' reference.
    ''' </summary>
    Dim frm_Detalhamento As String

End Class
