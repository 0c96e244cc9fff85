' Declares the settings window as a designer-style partial form: the controls for its general,
' interface, folder, remote, shortcut and category sections, two background workers, and a little
' state of its own. The constructor runs InitializeComponent, which builds the controls, before
' anything else can reach them. Two XmlDocument fields are created with the form and start empty,
' and the remaining fields hold results. Dispose releases the component container first and then
' always hands over to the base form, even if that first step fails.
Imports System.ComponentModel
Imports System.Xml

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SetupForm
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any method with a Handles clause on a control
    ''' is attached when the field is assigned. If a field is replaced at run time, the handlers
    ''' move to the new control and the old control stops raising them.
    ''' </summary>
    Friend WithEvents ButtonSetupOK As System.Windows.Forms.Button
    Friend WithEvents RadioButtonJPG As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAAI As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxImageFormat As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxInterfaceOptions As System.Windows.Forms.GroupBox
    Friend WithEvents PictureTemplatePreview As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBoxTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents TabInterface As System.Windows.Forms.TabPage
    Friend WithEvents ListViewMediaFolders As System.Windows.Forms.ListView
    Friend WithEvents ButtonAddFolder As System.Windows.Forms.Button
    Friend WithEvents ButtonDeleteFolder As System.Windows.Forms.Button
    Friend WithEvents ButtonEditFolder As System.Windows.Forms.Button
    Friend WithEvents TabFolders As System.Windows.Forms.TabPage
    Friend WithEvents TabControlSetup As System.Windows.Forms.TabControl
    Friend WithEvents LabelLanguage As System.Windows.Forms.Label
    Friend WithEvents TextBoxWorkspace As System.Windows.Forms.TextBox
    Friend WithEvents LabelWorkspace As System.Windows.Forms.Label
    Friend WithEvents ButtonWorkspace As System.Windows.Forms.Button
    Friend WithEvents ButtonInterface As System.Windows.Forms.Button
    Friend WithEvents LabelInterface As System.Windows.Forms.Label
    Friend WithEvents TextBoxInterface As System.Windows.Forms.TextBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelTemplateAuthor As System.Windows.Forms.Label
    Friend WithEvents CheckBoxCases As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSetupCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxScrollbar As System.Windows.Forms.CheckBox
    Friend WithEvents LabelLastDays As System.Windows.Forms.Label
    Friend WithEvents TextBoxLastDays As System.Windows.Forms.TextBox
    Friend WithEvents LabelRecentlyAdded As System.Windows.Forms.Label
    Friend WithEvents CheckBoxSelectionBox As System.Windows.Forms.CheckBox
    Friend WithEvents TabRemote As System.Windows.Forms.TabPage
    Friend WithEvents LabelIP As System.Windows.Forms.Label
    Friend WithEvents TextBoxIP As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxRemote As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxInfo As System.Windows.Forms.GroupBox
    Friend WithEvents LabelInformation As System.Windows.Forms.Label
    Friend WithEvents LabelTest As System.Windows.Forms.Label
    Friend WithEvents ButtonTest As System.Windows.Forms.Button
    ''' <summary>
    ''' A BackgroundWorker runs DoWork on a pool thread, so DoWork must not touch controls. Put UI
    ''' updates in ProgressChanged or RunWorkerCompleted, which run back on the UI thread when the
    ''' worker was created there. Calling RunWorkerAsync while IsBusy is True throws
    ''' InvalidOperationException, so a second click during a running test has to be guarded.
    ''' </summary>
    Friend WithEvents bgwTest As System.ComponentModel.BackgroundWorker
    Friend WithEvents PanelTest As System.Windows.Forms.Panel
    Friend WithEvents LabelMode As System.Windows.Forms.Label
    Friend WithEvents CheckBoxBasicMode As System.Windows.Forms.CheckBox
    Friend WithEvents LabelPosterRes As System.Windows.Forms.Label
    Friend WithEvents LabelSynopsisRes As System.Windows.Forms.Label
    Friend WithEvents GroupBoxMedOptions As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxCategories As System.Windows.Forms.GroupBox
    Friend WithEvents ListViewCategories As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents ComboBoxRecentSorting As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxSelection As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxRecents As System.Windows.Forms.GroupBox
    Friend WithEvents LabelRecentSorting As System.Windows.Forms.Label
    Friend WithEvents CheckBoxActivateRecent As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxShortcuts As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxTemplate As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxShortcutType As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxGenreList As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxShortcutPath As System.Windows.Forms.TextBox
    Friend WithEvents ButtonAddShortcut As System.Windows.Forms.Button
    Friend WithEvents TextBoxShortcutName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxNewShortcut As System.Windows.Forms.GroupBox
    Friend WithEvents LabelShortcutPath As System.Windows.Forms.Label
    Friend WithEvents LabelShortcutType As System.Windows.Forms.Label
    Friend WithEvents LabelShortcutName As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelShortcutGenre As System.Windows.Forms.Label
    Friend WithEvents ListBoxShortcuts As System.Windows.Forms.ListBox
    Friend WithEvents ComboBoxDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents LabelDatabase As System.Windows.Forms.Label
    ''' <summary>
    ''' This second worker follows the same threading rules as bgwTest and runs independently of it.
    ''' Both can therefore be busy at once, and neither one waits for the other to finish.
    ''' </summary>
    Friend WithEvents bgwGetCredits As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBoxCP As System.Windows.Forms.GroupBox
    Friend WithEvents LabelCredits As System.Windows.Forms.Label
    Friend WithEvents LabelUser As System.Windows.Forms.Label
    Friend WithEvents LinkLabelRegister As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelSubscribe As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxUser As System.Windows.Forms.TextBox
    Friend WithEvents LabelPassword As System.Windows.Forms.Label
    Friend WithEvents ButtonTestCP As System.Windows.Forms.Button
    Friend WithEvents LabelTestCP As System.Windows.Forms.Label
    Friend WithEvents LabelCertification As System.Windows.Forms.Label
    Friend WithEvents ComboBoxCertification As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxIgnoreArticles As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxArticles As System.Windows.Forms.TextBox
    Friend WithEvents LabelQuality As System.Windows.Forms.Label
    Friend WithEvents TextBoxQuality As System.Windows.Forms.TextBox
    Friend WithEvents ListViewSelections As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ComboBoxSelectionList As System.Windows.Forms.ComboBox
    Friend WithEvents LabelShortcutSelection As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAutoSelection As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxAutoSelection As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' This field has no initializer, so it is Nothing until something assigns it. Code that reads
    ''' it, for example to show a message, has to handle Nothing as well as an empty string.
    ''' </summary>
    Private DuneTestResult As String
    ''' <summary>
    ''' The flag starts as False for each new form, so an error recorded in one session does not
    ''' carry over to the next opening of the window.
    ''' </summary>
    Private CPError As Boolean = False
    ''' <summary>
    ''' Each XmlDocument is created empty together with the form, and its DocumentElement stays
    ''' Nothing until content is loaded or appended. Code that walks its nodes before that happens
    ''' must therefore check for Nothing.
    ''' </summary>
    Private Shortcuts As New XmlDocument
    Private Folders As New XmlDocument

    ''' <summary>
    ''' The control fields above stay Nothing until InitializeComponent assigns them. Any setup code
    ''' added to this constructor must therefore come after that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed, and its window handle released,
        ' even when disposing the component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, where other managed
            ' objects may already be gone, so only the explicit-dispose path touches components.
            ' The field is Nothing when the form owns no container-tracked components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base form releases its window handle and disposes the child controls it
            ' contains.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
