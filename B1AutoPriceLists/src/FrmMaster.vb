' Declares the FrmMaster Windows Forms window as a designer-style partial class, holding its
' controls as WithEvents fields. The constructor builds the controls through InitializeComponent.
' Disposal releases the component container before the base form cleans up.
Imports B1_AutoPriceLists.Maintenance
Imports System.Windows.Forms
Imports System.Threading
Imports System.Security.Cryptography

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMaster
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these controls, and assigning a new
    ''' control to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents pPurDocUnitPriceList As System.Windows.Forms.Panel
    Friend WithEvents bDefineStandard As System.Windows.Forms.Button
    Friend WithEvents cInstance As System.Windows.Forms.ComboBox
    Friend WithEvents bNewInstance As System.Windows.Forms.Button
    Friend WithEvents tPriceSQLSpecificZU As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents crPriceSQLSpecific As System.Windows.Forms.RadioButton
    Friend WithEvents crPriceSQLStandard As System.Windows.Forms.RadioButton
    Friend WithEvents tPriceSQLComplement As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents lInfoLecture As System.Windows.Forms.Label
    Friend WithEvents cBasePriceListDoc2 As System.Windows.Forms.ComboBox
    Friend WithEvents chUseBasePriceListDoc2 As System.Windows.Forms.CheckBox

    Private Const B1AutoPrixAchatKey As String = "YOUR_KEY_HERE"

    ''' <summary>
    ''' InitializeComponent must run first so that the control fields are populated before any other
    ''' code reads them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is released only on an explicit Dispose call, where disposing is
        ' True and the container exists. During finalization, other managed objects may already be
        ' gone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed last, after its own components.
        MyBase.Dispose(disposing)
    End Sub

End Class
