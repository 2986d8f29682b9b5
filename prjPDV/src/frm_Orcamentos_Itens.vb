' Declares a Windows Forms form class that holds five event-capable grid column fields plus
' private settings and state values, with no methods of its own here.
Imports System.Math
Imports Caliburn.Micro
Imports nMivorio.Bibliotecas.Apoio.Classes
Imports nMivorio.Bibliotecas.Apoio.Package
Imports nMivorio.Bibliotecas.Visual
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresaria.DBO
Imports Mivorio.Mapper
Imports Mivorio.Empresarial
Imports prj_PDV.Mensagem

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Typed as a component container; nothing in this code assigns it, so it stays Nothing until
    ''' set.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These five text-box grid columns are declared WithEvents, so methods can handle their events
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents DT_ENTREGA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_LOGIN_AUTORIZOU_DESCONTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_OBS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cancelado As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' At class level, Dim declares private fields, so both Integers start at zero.
    ''' </summary>
    Dim Linha_Atual As Integer
    Dim iTopRow As Integer
    ''' <summary>
    ''' Declared as Byte rather than Boolean, so these two hold any value from 0 to 255.
    ''' </summary>
    Private Usa_Controle_por_Lote As Byte
    Private Usa_Controle_por_Almoxarifado As Byte
    ''' <summary>
    ''' Both decimal-place counts start at zero until assigned.
    ''' </summary>
    Private Numero_Casas_Decimais_Quantidade As Integer
    Private Numero_Casas_Decimais_Vl_Unitario As Integer
    Private X_Unidade_Inteira As Boolean
    Private X_Altera_Valor_Orcamento As Boolean
    Private X_Preco_Venda_Custo_Medio As Boolean
    Private X_Produto_Promocao As Boolean
    Private Promocao As Promocao
    Private X_Produto_Condicao_Especial As Boolean
    Private Ds_Mensagem_Promocao As String
    Private X_Valida_Estoque As Boolean
    ''' <summary>
    ''' Stored as a String, not a number, and is Nothing until set.
    ''' </summary>
    Private Vl_Ultima_Cotacao As String

    ''' <summary>
    ''' Dim makes this and X_Tipo_Alteracao private Booleans that start as False.
    ''' </summary>
    Dim X_PDV As Boolean

    Dim X_Tipo_Alteracao As Boolean

End Class
