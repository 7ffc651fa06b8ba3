' Declares part of the main window, a Windows Forms form whose constructor runs
' InitializeComponent and whose Dispose releases the designer's component container before
' disposing the base form. It also holds fields for the form's menu items, text boxes, labels,
' status list and grid columns. Option Compare Text makes string comparisons in this file ignore
' case, so "ABC" = "abc" is True.
Option Compare Text

Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

#Region "Class Variables"
    ''' <summary>
    ''' Integer field, so it starts at 0 until a member assigns it.
    ''' </summary>
    Dim printItemCount As Integer
    ''' <summary>
    ''' Built once per form instance: the String(Char, Integer) constructor repeats the underscore
    ''' 150 times, giving a fixed-width separator line.
    ''' </summary>
    Dim sepString As New String("_"c, 150)
    ''' <summary>
    ''' A single tab character held in a field for joining text into tab-separated columns.
    ''' </summary>
    Dim tab As Char = ControlChars.Tab

#End Region

#Region "Methods"
    ''' <summary>
    ''' Field initialisers run before this body, so sepString and tab are already set when
    ''' InitializeComponent executes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' components is only disposed on an explicit Dispose call; during finalisation
            ' disposing is False, and a form that never created the container leaves it Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events with Handles clauses; assigning
    ''' another control to one of these fields moves those handlers to it.
    ''' </summary>
    Friend WithEvents mnuPageSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPreferences As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpt2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpt3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpt4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWebSite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbDuration As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents mnuBackup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbHD As System.Windows.Forms.ComboBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents tbCNID As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents mnuForum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFixDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCompact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuValidate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateValidation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefreshValidation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbFilename As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmnuRefreshFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lbStatus As System.Windows.Forms.ListBox
    Friend WithEvents mnuRunUnattended As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuArchive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHideArchived As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuValidateLocations As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMLDroid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMLDroidFilename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMLDroidRefresh As System.Windows.Forms.ToolStripMenuItem

End Class
