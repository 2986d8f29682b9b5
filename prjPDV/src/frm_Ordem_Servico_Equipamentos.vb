' Declares the controls and a few private integer fields of a Windows Forms form whose text boxes
' hold details of an electronic item, such as model, power, voltage, serial number, defect and
' solution. Only declarations appear here, so the text boxes, panels and labels are created,
' placed and wired to events elsewhere in the partial class.
Imports ADODB

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Ordem_Servico_Equipamentos
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods marked with a Handles clause receive this control's events. Friend
    ''' gives access to any code in the same assembly.
    ''' </summary>
    Friend WithEvents txt_Eletronico_Modelo As System.Windows.Forms.TextBox
    ''' <summary>
    ''' From here on, each text box is declared with its own Panel and Label.
    ''' </summary>
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_Potencia As System.Windows.Forms.TextBox
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_RPM As System.Windows.Forms.TextBox
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_Tensao As System.Windows.Forms.TextBox
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_Setor As System.Windows.Forms.TextBox
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_NroSerie As System.Windows.Forms.TextBox
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_Corrente As System.Windows.Forms.TextBox
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_Defeito As System.Windows.Forms.TextBox
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_Solucao As System.Windows.Forms.TextBox
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_TesteAVazio As System.Windows.Forms.TextBox
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_IsolacaoBOBMassa As System.Windows.Forms.TextBox
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txt_Eletronico_IsolacaoBOBBOB As System.Windows.Forms.TextBox

    ''' <summary>
    ''' These Integer fields start at 0 and keep that value until other code in the class assigns
    ''' them.
    ''' </summary>
    Private Linha_Atual As Integer
    Private iTopRow As Integer

    ''' <summary>
    ''' These are also 0 until set, so any code that reads them first would format values with zero
    ''' decimal places.
    ''' </summary>
    Private Numero_Casas_Decimais_Quantidade As Integer
    Private Numero_Casas_Decimais_Vl_Unitario As Integer

End Class
