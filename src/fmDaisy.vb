' Declares the controls, menu items and private state of a Windows Forms window, and releases its
' designer component container when the form is disposed. The constructor runs
' InitializeComponent; the Dispose override frees components and then always hands off to the base
' Form.
Imports System.ComponentModel
Imports System.IO.Ports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fmDaisy
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these controls are declared WithEvents, assigning one of these fields automatically
    ''' attaches or detaches any handlers that name it in a Handles clause.
    ''' </summary>
    Friend WithEvents lbBMI As System.Windows.Forms.Label
    Friend WithEvents lbHt As System.Windows.Forms.Label
    Friend WithEvents lbWt As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tabConfig As System.Windows.Forms.TabPage
    Friend WithEvents bnSave As System.Windows.Forms.Button
    Friend WithEvents tbComPort As System.Windows.Forms.TextBox
    Friend WithEvents lb1 As System.Windows.Forms.Label
    Friend WithEvents lbID As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tabReport As System.Windows.Forms.TabPage
    Friend WithEvents lbRange As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents bnQuit As System.Windows.Forms.Button
    Friend WithEvents bnHide As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents rdSGP As System.Windows.Forms.RadioButton
    Friend WithEvents rdWHO As System.Windows.Forms.RadioButton
    Friend WithEvents lbTarget As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbStatus As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents icoDaisy As System.Windows.Forms.NotifyIcon
    Friend WithEvents bnIndividual As System.Windows.Forms.Button
    Friend WithEvents bnFull As System.Windows.Forms.Button
    Friend WithEvents tbOrganisation As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pbReport As System.Windows.Forms.ProgressBar
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents bnDept As System.Windows.Forms.Button
    Friend WithEvents bnDetect As System.Windows.Forms.Button

    ''' <summary>
    ''' These state fields start as False or Nothing, and nothing in the constructor sets them.
    ''' </summary>
    Private IsScanning As Boolean = False
    Private PortReady As Boolean = False
    Private blnMachineFound As Boolean = False
    Private strBuffer, strRecord As String
    Private objXls As Object
    Private IsWHO As Boolean

    Private mnu As ContextMenu
    ''' <summary>
    ''' Only the two items, not the menu held in mnu, are declared WithEvents, so only their events
    ''' can be handled through Handles clauses.
    ''' </summary>
    Friend WithEvents menuItem1 As MenuItem
    Friend WithEvents menuItem2 As MenuItem

    Public Sub New()


        InitializeComponent()

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects must not be touched; components can be Nothing if no component was ever
            ' added to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placing this in Finally means the base form is still disposed even if disposing the
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
