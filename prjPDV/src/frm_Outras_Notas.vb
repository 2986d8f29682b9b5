' Declares the controls and private state of a Windows Forms form: menu items and separators, many
' panels, labels, text boxes, combo boxes and one button. Each control is Friend WithEvents, so
' any method of the class can attach to its events with a Handles clause, and other code in the
' same assembly can reach it directly. None of the private fields has an initializer, so each
' starts at its type's default: Nothing for strings, lists and DataSets, zero for numbers and
' False for Booleans. The class must assign the reference-type fields before they are used.
Imports ADODB
Imports System.Xml.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Web.Services.Protocols
Imports System
Imports System.Security.Cryptography
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Mivorio.Utilitarios.Funcoes_Gerais
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresaria.DBO
Imports System.ComponentModel.DataAnnotations
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Bibliotecas

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These menu items are ToolStripMenuItem entries, but ToolStripMenuItem10 and
    ''' ToolStripMenuItem11 are declared as ToolStripSeparator despite their names, so any cast of
    ''' them to ToolStripMenuItem would fail at run time.
    ''' </summary>
    Friend WithEvents btn_InformacoesDeImportacao As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Lancamentos_Importados As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Imprimir_Romaneio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Complementares As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Estornar_Chegada_Mercadoria As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_UF_Consumo_Produtos As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Panel43 through Panel1 are plain containers declared WithEvents. Renaming any of them breaks
    ''' every Handles clause and reference that uses the old name.
    ''' </summary>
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
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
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
    Friend WithEvents lay_Produto As System.Windows.Forms.Panel
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ImprimirContrato As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_ImprimirDistrato As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel44 As System.Windows.Forms.Panel
    ''' <summary>
    ''' The text box holds the value only as text, so any calculation with it needs a conversion
    ''' first.
    ''' </summary>
    Friend WithEvents txt_VlAdicionalUnitario As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents btn_VisualizarDanfeSimplficado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Reprocessar_Faturamento As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The context menu strip is declared alongside the other controls and shows nothing until it
    ''' is assigned to a control's ContextMenuStrip property.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pnl_Ind_Pres As System.Windows.Forms.Panel
    Friend WithEvents cmb_Nr_Ind_Pres As System.Windows.Forms.ComboBox
    Friend WithEvents Label300 As System.Windows.Forms.Label
    ''' <summary>
    ''' This identifier contains an accented letter, which Visual Basic accepts because identifiers
    ''' may hold Unicode letters. Every reference to it must match that spelling exactly.
    ''' </summary>
    Friend WithEvents ReferênciarCupomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pnl_Destino_Operacao As System.Windows.Forms.Panel
    Friend WithEvents cmb_Nr_Destino_Operacao As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnl_TabelaContabil As Panel
    Friend WithEvents txt_TabelaContabil As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents btn_TabelaContabil As Button
    Friend WithEvents lbl_TabelaContabil As Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label

    ''' <summary>
    ''' The field starts at 0 until assigned, so a read before assignment silently returns zero
    ''' rather than failing.
    ''' </summary>
    Private Nr_Regime_Apuracao_Custo As Integer

    ''' <summary>
    ''' No list is created here, so the field is Nothing until one is assigned. Calling Add or
    ''' looping over it before then throws NullReferenceException.
    ''' </summary>
    Private Lista_Documentos_Importados As List(Of Documentos_Importados)

    ''' <summary>
    ''' The DataSet starts as Nothing, so reading its Tables before one is assigned throws
    ''' NullReferenceException.
    ''' </summary>
    Private Ds_Grade_Tributaria As DataSet

    ''' <summary>
    ''' The flag starts False and, as a field, keeps its value between calls until the class resets
    ''' it.
    ''' </summary>
    Private X_Alterou_Valores As Boolean
    ''' <summary>
    ''' As a Byte, the field can only hold 0 through 255 and starts at 0. Assigning a value outside
    ''' that range raises OverflowException.
    ''' </summary>
    Private X_Gera_Danfe_Paisagem_Retrato As Byte
    ''' <summary>
    ''' The field is a String that starts as Nothing, so it must be parsed before any numeric use.
    ''' </summary>
    Private Vl_Pre_Emprego As String

    ''' <summary>
    ''' As an Int64, the field starts at 0 until assigned.
    ''' </summary>
    Private Cod_Tipo_Empresa As Int64
    Private X_Nota_Importacao As Boolean

    Private X_Estoque_Futuro As Boolean
    Private X_Credito_IPI As Boolean
    Private X_Data_Hora_Saida_NF As Boolean

    ''' <summary>
    ''' These totals are stored as String rather than a numeric type, so each must be parsed before
    ''' any arithmetic. Each starts as Nothing, so a parse that runs before assignment has to handle
    ''' that case.
    ''' </summary>
    Private Vl_ICMS_Total_NF As String
    Private Vl_II_Total_NF As String
    Private Vl_Pis_Total_NF As String
    Private Vl_Cofins_Total_NF As String

    Private Vl_Outras_Adicoes As String

    'Foram criados variaveis para passar a descrição da marca e espécie, pois ao Salvar a NFE a regra altera ao validar Marca e Espécie

End Class
