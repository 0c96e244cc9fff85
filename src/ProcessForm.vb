' Runs a background pass over the selected media, showing progress and any errors in this dialog.
' For each entry in SelectedMedias, DoWork loads the entry into a fresh XmlInfo document, looks up
' its video files and hands off to movie or TV-show processing. It then saves the result under the
' workspace data folder, replaces the entry in Medias and reports a percentage. ProgressChanged
' moves the bar on the UI thread. RunWorkerCompleted either closes the dialog when no errors were
' listed or shows the error list.
Imports System.Xml
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProcessForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProcessForm))
        Me.ButtonProcessClose = New System.Windows.Forms.Button()
        Me.bgwProcessMedias = New System.ComponentModel.BackgroundWorker()
        Me.ButtonProcessCancel = New System.Windows.Forms.Button()
        Me.bgwExport = New System.ComponentModel.BackgroundWorker()
        Me.PanelProgress = New System.Windows.Forms.Panel()
        Me.ProgressBarProcess = New System.Windows.Forms.ProgressBar()
        Me.LabelCurrentTask = New System.Windows.Forms.Label()
        Me.LabelCurrentItem = New System.Windows.Forms.Label()
        Me.LabelTopBar = New System.Windows.Forms.Label()
        Me.PictureBoxTopBar = New System.Windows.Forms.PictureBox()
        Me.ListViewErrors = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PanelProgress.SuspendLayout()
        CType(Me.PictureBoxTopBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonProcessClose
        '
        Me.ButtonProcessClose.Location = New System.Drawing.Point(169, 176)
        Me.ButtonProcessClose.Name = "ButtonProcessClose"
        Me.ButtonProcessClose.Size = New System.Drawing.Size(96, 23)
        Me.ButtonProcessClose.TabIndex = 0
        Me.ButtonProcessClose.TabStop = False
        Me.ButtonProcessClose.Text = "_Fermer"
        Me.ButtonProcessClose.UseVisualStyleBackColor = True
        '
        'bgwProcessMedias
        '
        Me.bgwProcessMedias.WorkerReportsProgress = True
        Me.bgwProcessMedias.WorkerSupportsCancellation = True
        '
        'ButtonProcessCancel
        '
        Me.ButtonProcessCancel.Location = New System.Drawing.Point(169, 176)
        Me.ButtonProcessCancel.Name = "ButtonProcessCancel"
        Me.ButtonProcessCancel.Size = New System.Drawing.Size(96, 23)
        Me.ButtonProcessCancel.TabIndex = 1
        Me.ButtonProcessCancel.TabStop = False
        Me.ButtonProcessCancel.Text = "_Abandonner"
        Me.ButtonProcessCancel.UseVisualStyleBackColor = True
        '
        'bgwExport
        '
        Me.bgwExport.WorkerReportsProgress = True
        Me.bgwExport.WorkerSupportsCancellation = True
        '
        'PanelProgress
        '
        Me.PanelProgress.BackColor = System.Drawing.Color.White
        Me.PanelProgress.Controls.Add(Me.ProgressBarProcess)
        Me.PanelProgress.Controls.Add(Me.LabelCurrentTask)
        Me.PanelProgress.Controls.Add(Me.LabelCurrentItem)
        Me.PanelProgress.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelProgress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PanelProgress.Location = New System.Drawing.Point(0, 48)
        Me.PanelProgress.Name = "PanelProgress"
        Me.PanelProgress.Size = New System.Drawing.Size(434, 114)
        Me.PanelProgress.TabIndex = 3
        '
        'ProgressBarProcess
        '
        Me.ProgressBarProcess.Location = New System.Drawing.Point(12, 72)
        Me.ProgressBarProcess.MarqueeAnimationSpeed = 10
        Me.ProgressBarProcess.Name = "ProgressBarProcess"
        Me.ProgressBarProcess.Size = New System.Drawing.Size(410, 23)
        Me.ProgressBarProcess.TabIndex = 3
        '
        'LabelCurrentTask
        '
        Me.LabelCurrentTask.Location = New System.Drawing.Point(12, 38)
        Me.LabelCurrentTask.Name = "LabelCurrentTask"
        Me.LabelCurrentTask.Size = New System.Drawing.Size(410, 23)
        Me.LabelCurrentTask.TabIndex = 2
        Me.LabelCurrentTask.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelCurrentItem
        '
        Me.LabelCurrentItem.Location = New System.Drawing.Point(12, 15)
        Me.LabelCurrentItem.Name = "LabelCurrentItem"
        Me.LabelCurrentItem.Size = New System.Drawing.Size(410, 23)
        Me.LabelCurrentItem.TabIndex = 1
        Me.LabelCurrentItem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelTopBar
        '
        Me.LabelTopBar.AutoSize = True
        Me.LabelTopBar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTopBar.ForeColor = System.Drawing.Color.White
        Me.LabelTopBar.Location = New System.Drawing.Point(12, 12)
        Me.LabelTopBar.Name = "LabelTopBar"
        Me.LabelTopBar.Size = New System.Drawing.Size(110, 25)
        Me.LabelTopBar.TabIndex = 4
        Me.LabelTopBar.Text = "_Opération"
        '
        'PictureBoxTopBar
        '
        Me.PictureBoxTopBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBoxTopBar.Image = My.Resources.Resources.FormTopBar
        Me.PictureBoxTopBar.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxTopBar.Name = "PictureBoxTopBar"
        Me.PictureBoxTopBar.Size = New System.Drawing.Size(434, 48)
        Me.PictureBoxTopBar.TabIndex = 2
        Me.PictureBoxTopBar.TabStop = False
        '
        'ListViewErrors
        '
        Me.ListViewErrors.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewErrors.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListViewErrors.FullRowSelect = True
        Me.ListViewErrors.GridLines = True
        Me.ListViewErrors.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewErrors.Location = New System.Drawing.Point(12, 218)
        Me.ListViewErrors.MultiSelect = False
        Me.ListViewErrors.Name = "ListViewErrors"
        Me.ListViewErrors.Size = New System.Drawing.Size(410, 122)
        Me.ListViewErrors.TabIndex = 2
        Me.ListViewErrors.TabStop = False
        Me.ListViewErrors.UseCompatibleStateImageBehavior = False
        Me.ListViewErrors.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "_ColumnHeader"
        Me.ColumnHeader1.Width = 164
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "_ColumnHeader"
        Me.ColumnHeader2.Width = 225
        '
        'ProcessForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(434, 352)
        Me.Controls.Add(Me.ListViewErrors)
        Me.Controls.Add(Me.LabelTopBar)
        Me.Controls.Add(Me.PanelProgress)
        Me.Controls.Add(Me.PictureBoxTopBar)
        Me.Controls.Add(Me.ButtonProcessCancel)
        Me.Controls.Add(Me.ButtonProcessClose)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProcessForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.PanelProgress.ResumeLayout(False)
        CType(Me.PictureBoxTopBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonProcessClose As System.Windows.Forms.Button
    ''' <summary>
    ''' The designer turns on progress reporting and cancellation for this worker, which DoWork
    ''' needs for ReportProgress and CancellationPending.
    ''' </summary>
    Friend WithEvents bgwProcessMedias As System.ComponentModel.BackgroundWorker
    Friend WithEvents ButtonProcessCancel As System.Windows.Forms.Button
    Friend WithEvents bgwExport As System.ComponentModel.BackgroundWorker
    Friend WithEvents PanelProgress As System.Windows.Forms.Panel
    Friend WithEvents ProgressBarProcess As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelCurrentTask As System.Windows.Forms.Label
    Friend WithEvents LabelCurrentItem As System.Windows.Forms.Label
    Friend WithEvents LabelTopBar As System.Windows.Forms.Label
    Friend WithEvents PictureBoxTopBar As System.Windows.Forms.PictureBox
    Friend WithEvents ListViewErrors As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader

#Region "Variables"

    'Variables propres aux médias
    Private UseDuration As Boolean
    ''' <summary>
    ''' Rebuilt on every loop pass, so it only ever holds the item being processed.
    ''' </summary>
    Private XmlInfo As XmlDocument

    'Variables propres à l'export
    Private ExportError As Boolean
    Private ExportErrorText As String

#End Region

#Region "Subs"

    Private Sub bgwProcessMedias_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwProcessMedias.DoWork

        'Objets temporaires
        Dim x As Object

        ' Position is reset so the percentage starts from zero on each run.
        Position = 0
        Episodes = New Collection
        SetTitle("0%")

        'Pour chaque media selectionné
        For Each x In SelectedMedias
            ' Once cancellation is pending, the remaining items are skipped but the loop still
            ' runs to the end. Setting e.Cancel makes RunWorkerCompleted see Cancelled as True.
            If Me.bgwProcessMedias.CancellationPending Then
                e.Cancel = True
            Else

                'On réinitialise la variable XmlInfo, et on injecte le média en cours de traitement (x) à l'intérieur
                XmlInfo = New XmlDocument
                ' The item's outer XML is wrapped with a declaration into a standalone document,
                ' so the "//item/..." paths below resolve within this item alone.
                XmlInfo.LoadXml("<?xml version='1.0' encoding='utf-8'?>" & x.OuterXml)

                'On affiche l'item en cours
                SetLabelItem(XmlInfo.SelectSingleNode("//item/filename").InnerText)

                'On récupère les fichiers vidéos correspondants au media et que l'on stocke dans VideoFiles
                VideoFiles = GetVideoFiles(x)
                ' Nothing means no video files were found; the item is then logged as the filename
                ' and a message joined by "|", and it is still saved and re-added below.
                If VideoFiles IsNot Nothing Then

                    'Selon si c'est un film ou une serie, on appelle une sub ou une autre
                    Select Case XmlInfo.SelectSingleNode("//item/type").InnerText
                        ' The type text is compared with the MediaType values, and any other type
                        ' is left unprocessed.
                        Case MediaType.Movie
                            ProcessMovie()
                        Case MediaType.TVShow
                            ProcessTVShow()
                    End Select

                Else
                    DisplayError(x.SelectSingleNode("//item/filename").InnerText & "|" & GetString("113"))
                End If

                'Sauvegarde du XmlInfo dans le dossier de travail
                XmlInfo.Save(My.Settings.Workspace & "\data\" & XmlInfo.SelectSingleNode("//item/filename").InnerText & "\data.xml")

                'On supprime alors le média en cours de Medias[]
                Medias.Remove(x.SelectSingleNode("//item/filename").InnerText)

                'Puis on le ré-intègre
                Medias.Add(XmlInfo.DocumentElement, x.SelectSingleNode("//item/filename").InnerText)

                'On signale à la form qu'un % du traitement a été effectué
                Percentage = 100 - CInt((CDec(SelectedMedias.Count) - CDec(Position + 1)) / CDec(SelectedMedias.Count) * 100)
                ' The percentage is 100 - ((count - (Position + 1)) / count * 100). With 4 items
                ' the first pass gives 100 - 75 = 25 and the fourth gives 100. The title shows the
                ' same value.
                bgwProcessMedias.ReportProgress(Percentage)
                SetTitle(Percentage & "%")

                'On incrémente la variable Position
                Position += 1
            End If

            ' ChangeID is cleared after every pass, including skipped ones.
            ChangeID = ""
        Next

    End Sub

    Private Sub bgwProcessMedias_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwProcessMedias.ProgressChanged
        ' This handler runs on the UI thread, so the progress bar can be set directly.
        Me.ProgressBarProcess.Value = e.ProgressPercentage
    End Sub

    Private Sub bgwProcessMedias_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwProcessMedias.RunWorkerCompleted

        'Gestion du temps avant affichage du bouton et des erreurs
        For X As Integer = 1 To 75
            ' About 75 × 10 ms of pausing while pumping messages, so the final progress is painted
            ' before the result is shown.
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Next

        'Affichage bouton Ok et text 100% si aucune erreur
        If Me.ListViewErrors.Items.Count = 0 Then
            Me.ButtonProcessClose.Visible = True
            ' With no errors, the Close button is shown and clicked in code, so the dialog
            ' finishes on its own.
            ButtonProcessClose.PerformClick()
        Else
            ' The item label shows whether the run finished or was cancelled.
            If e.Cancelled = False Then
                Me.LabelCurrentItem.Text = GetString("100") & " !"
            Else
                Me.LabelCurrentItem.Text = GetString("101") & " !"
            End If
            Me.ButtonProcessCancel.Visible = False
            Me.ButtonProcessClose.Visible = True
            Me.LabelCurrentTask.Text = GetString("102") & "."
            ' The form is made tall enough to show the error list, which sits from 218 to 340 in
            ' client coordinates.
            Me.Height = 380
        End If

        If My.Settings.MovieDB = 1 Then
            ' The IsBusy check matters because RunWorkerAsync throws if the credits worker is
            ' already running.
            If Not SetupForm.bgwGetCredits.IsBusy Then
                SetupForm.bgwGetCredits.RunWorkerAsync({SetupForm.TextBoxUser.Text, SetupForm.TextBoxPassword.Text})
            End If
        End If

    End Sub

#End Region

End Class
