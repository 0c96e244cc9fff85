' Declares the designer-side part of MainForm: its controls, menus and a background worker, plus
' private state for a selected index, loading flags, a media tab page and an XML node. WithEvents
' fields let the form's handlers bind through Handles clauses. The constructor builds every
' control through InitializeComponent, and Dispose releases the component container before the
' base form.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#Region "Fields"
    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one moves its Handles-bound
    ''' event handlers to that control.
    ''' </summary>
    Friend WithEvents TextBoxTagLine As TextBox
    Friend WithEvents LabelTagLine As Label
    Friend WithEvents TextBoxStudio As TextBox
    Friend WithEvents LabelStudio As Label
    Friend WithEvents TextBoxGenres As TextBox
    Friend WithEvents bgwResetInterface As BackgroundWorker
    Friend WithEvents ItemManualEdit As ToolStripMenuItem
    Friend WithEvents ButtonGenres As Button
    Friend WithEvents MenuGenres As ContextMenuStrip
    Friend WithEvents ItemGenreList As ToolStripMenuItem
    Friend WithEvents MenuStatusSeparator As ToolStripSeparator
    Friend WithEvents MenuProcessSeparator As ToolStripSeparator
    Friend WithEvents ItemProcessAllEpisodes As ToolStripMenuItem
    Friend WithEvents MenuSagas As ContextMenuStrip
    Friend WithEvents TextBoxNewSaga As ToolStripTextBox
    Friend WithEvents MenuSagasSeparator As ToolStripSeparator
    Friend WithEvents ItemSagas As ToolStripMenuItem
    Friend WithEvents LabelSortTitle As Label
    Friend WithEvents TextBoxSortTitle As TextBox
    Friend WithEvents MenuSaga As ContextMenuStrip
    Friend WithEvents MenuEditSaga As ToolStripMenuItem
    Friend WithEvents MenuDeleteSaga As ToolStripMenuItem
    Friend WithEvents MenuSelections As ContextMenuStrip
    Friend WithEvents ItemSelections As ToolStripMenuItem
    Friend WithEvents TextBoxNewSelection As ToolStripTextBox
    Friend WithEvents MenuSelectionsSeparator As ToolStripSeparator
    Friend WithEvents MenuSelection As ContextMenuStrip
    Friend WithEvents MenuDeleteSelection As ToolStripMenuItem
    Friend WithEvents MenuMediaSeparator3 As ToolStripSeparator
    Friend WithEvents CheckBoxInvertFilter As CheckBox
    Friend WithEvents ItemSagaList As ToolStripMenuItem
    Friend WithEvents ItemAllSagas As ToolStripMenuItem
    Friend WithEvents ItemAllSelections As ToolStripMenuItem
    Friend WithEvents ItemProcessReloadMedia As ToolStripMenuItem
    Friend WithEvents ItemReloadMedia As ToolStripMenuItem

    Private LoadImagesThread As Threading.Thread
    Private MediaPage As TabPage
    Private DuneCommand As String
    ''' <summary>
    ''' Starts at -1, which is below any zero-based index, so no item counts as current until one is
    ''' chosen.
    ''' </summary>
    Private CurrentIndex As Integer = -1
    Private LoadingInfos As Boolean = False
    Private NoStatusUpdate As Boolean = False
    Private MediaInfoNode As Xml.XmlNode
#End Region

    ''' <summary>
    ''' Win32 mouse-capture functions from user32, declared here so the form can call them directly.
    ''' </summary>
    Private Declare Function SetCapture Lib "user32" (ByVal hwnd As Long) As Long
    Private Declare Function ReleaseCapture Lib "user32" () As Long

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because it is what creates
    ''' and assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            ' components stays Nothing when no container-owned components exist, and managed
            ' objects are only released on an explicit Dispose, not during finalization.
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, the base Form cleanup still runs if disposing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
