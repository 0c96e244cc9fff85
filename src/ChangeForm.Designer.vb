<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangeForm
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChangeForm))
        Me.ButtonSelect = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.TextBoxManualSearch = New System.Windows.Forms.TextBox
        Me.ButtonSearch = New System.Windows.Forms.Button
        Me.LabelManualSearch = New System.Windows.Forms.Label
        Me.ListViewResults = New System.Windows.Forms.ListView
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.StateImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListPoster = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'ButtonSelect
        '
        Me.ButtonSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSelect.Location = New System.Drawing.Point(536, 433)
        Me.ButtonSelect.Name = "ButtonSelect"
        Me.ButtonSelect.Size = New System.Drawing.Size(80, 23)
        Me.ButtonSelect.TabIndex = 2
        Me.ButtonSelect.Text = "_Sélectionner"
        Me.ButtonSelect.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(622, 433)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 23)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "_Annuler"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'TextBoxManualSearch
        '
        Me.TextBoxManualSearch.AcceptsReturn = True
        Me.TextBoxManualSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBoxManualSearch.Location = New System.Drawing.Point(12, 433)
        Me.TextBoxManualSearch.Name = "TextBoxManualSearch"
        Me.TextBoxManualSearch.Size = New System.Drawing.Size(192, 23)
        Me.TextBoxManualSearch.TabIndex = 1
        '
        'ButtonSearch
        '
        Me.ButtonSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonSearch.Image = My.Resources.Resources.search
        Me.ButtonSearch.Location = New System.Drawing.Point(206, 432)
        Me.ButtonSearch.Name = "ButtonSearch"
        Me.ButtonSearch.Size = New System.Drawing.Size(24, 24)
        Me.ButtonSearch.TabIndex = 13
        Me.ButtonSearch.UseVisualStyleBackColor = True
        '
        'LabelManualSearch
        '
        Me.LabelManualSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelManualSearch.AutoSize = True
        Me.LabelManualSearch.Location = New System.Drawing.Point(10, 417)
        Me.LabelManualSearch.Name = "LabelManualSearch"
        Me.LabelManualSearch.Size = New System.Drawing.Size(122, 15)
        Me.LabelManualSearch.TabIndex = 0
        Me.LabelManualSearch.Text = "_Recherche manuelle:"
        '
        'ListViewResults
        '
        Me.ListViewResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.ListViewResults.FullRowSelect = True
        Me.ListViewResults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewResults.LabelWrap = False
        Me.ListViewResults.Location = New System.Drawing.Point(12, 12)
        Me.ListViewResults.MultiSelect = False
        Me.ListViewResults.Name = "ListViewResults"
        Me.ListViewResults.ShowGroups = False
        Me.ListViewResults.Size = New System.Drawing.Size(690, 390)
        Me.ListViewResults.StateImageList = Me.StateImageList
        Me.ListViewResults.TabIndex = 0
        Me.ListViewResults.TileSize = New System.Drawing.Size(650, 128)
        Me.ListViewResults.UseCompatibleStateImageBehavior = False
        Me.ListViewResults.View = System.Windows.Forms.View.Tile
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.DisplayIndex = 3
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.DisplayIndex = 0
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.DisplayIndex = 1
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.DisplayIndex = 2
        '
        'StateImageList
        '
        Me.StateImageList.ImageStream = CType(resources.GetObject("StateImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.StateImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.StateImageList.Images.SetKeyName(0, "blank.png")
        '
        'ImageListPoster
        '
        Me.ImageListPoster.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageListPoster.ImageSize = New System.Drawing.Size(90, 120)
        Me.ImageListPoster.TransparentColor = System.Drawing.Color.Transparent
        '
        'ChangeForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(714, 468)
        Me.Controls.Add(Me.ListViewResults)
        Me.Controls.Add(Me.ButtonSearch)
        Me.Controls.Add(Me.LabelManualSearch)
        Me.Controls.Add(Me.TextBoxManualSearch)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonSelect)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChangeForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "_Changer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonSelect As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents TextBoxManualSearch As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSearch As System.Windows.Forms.Button
    Friend WithEvents LabelManualSearch As System.Windows.Forms.Label
    Friend WithEvents ListViewResults As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageListPoster As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents StateImageList As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
End Class
