<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddFolderForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddFolderForm))
        Me.ButtonFolder = New System.Windows.Forms.Button()
        Me.LabelFolder = New System.Windows.Forms.Label()
        Me.TextBoxFolder = New System.Windows.Forms.TextBox()
        Me.ComboBoxFolderType = New System.Windows.Forms.ComboBox()
        Me.LabelFolderType = New System.Windows.Forms.Label()
        Me.ButtonFolderOK = New System.Windows.Forms.Button()
        Me.ButtonFolderCancel = New System.Windows.Forms.Button()
        Me.LabelDunePath = New System.Windows.Forms.Label()
        Me.ComboBoxDunePath = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'ButtonFolder
        '
        Me.ButtonFolder.Image = CType(resources.GetObject("ButtonFolder.Image"), System.Drawing.Image)
        Me.ButtonFolder.Location = New System.Drawing.Point(399, 25)
        Me.ButtonFolder.Name = "ButtonFolder"
        Me.ButtonFolder.Size = New System.Drawing.Size(23, 23)
        Me.ButtonFolder.TabIndex = 1
        Me.ButtonFolder.UseVisualStyleBackColor = True
        '
        'LabelFolder
        '
        Me.LabelFolder.AutoSize = True
        Me.LabelFolder.Location = New System.Drawing.Point(136, 10)
        Me.LabelFolder.Name = "LabelFolder"
        Me.LabelFolder.Size = New System.Drawing.Size(53, 15)
        Me.LabelFolder.TabIndex = 9
        Me.LabelFolder.Text = "_Dossier:"
        '
        'TextBoxFolder
        '
        Me.TextBoxFolder.Location = New System.Drawing.Point(138, 26)
        Me.TextBoxFolder.Name = "TextBoxFolder"
        Me.TextBoxFolder.ReadOnly = True
        Me.TextBoxFolder.Size = New System.Drawing.Size(255, 23)
        Me.TextBoxFolder.TabIndex = 1
        Me.TextBoxFolder.TabStop = False
        '
        'ComboBoxFolderType
        '
        Me.ComboBoxFolderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxFolderType.FormattingEnabled = True
        Me.ComboBoxFolderType.Location = New System.Drawing.Point(12, 26)
        Me.ComboBoxFolderType.Name = "ComboBoxFolderType"
        Me.ComboBoxFolderType.Size = New System.Drawing.Size(96, 23)
        Me.ComboBoxFolderType.TabIndex = 0
        '
        'LabelFolderType
        '
        Me.LabelFolderType.AutoSize = True
        Me.LabelFolderType.Location = New System.Drawing.Point(10, 10)
        Me.LabelFolderType.Name = "LabelFolderType"
        Me.LabelFolderType.Size = New System.Drawing.Size(41, 15)
        Me.LabelFolderType.TabIndex = 6
        Me.LabelFolderType.Text = "_Type:"
        '
        'ButtonFolderOK
        '
        Me.ButtonFolderOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonFolderOK.Location = New System.Drawing.Point(266, 124)
        Me.ButtonFolderOK.Name = "ButtonFolderOK"
        Me.ButtonFolderOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFolderOK.TabIndex = 3
        Me.ButtonFolderOK.Text = "_OK"
        Me.ButtonFolderOK.UseVisualStyleBackColor = True
        '
        'ButtonFolderCancel
        '
        Me.ButtonFolderCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonFolderCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonFolderCancel.Location = New System.Drawing.Point(347, 124)
        Me.ButtonFolderCancel.Name = "ButtonFolderCancel"
        Me.ButtonFolderCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFolderCancel.TabIndex = 4
        Me.ButtonFolderCancel.Text = "_Annuler"
        Me.ButtonFolderCancel.UseVisualStyleBackColor = True
        '
        'LabelDunePath
        '
        Me.LabelDunePath.AutoSize = True
        Me.LabelDunePath.Location = New System.Drawing.Point(136, 57)
        Me.LabelDunePath.Name = "LabelDunePath"
        Me.LabelDunePath.Size = New System.Drawing.Size(88, 15)
        Me.LabelDunePath.TabIndex = 13
        Me.LabelDunePath.Text = "_Chemin Dune:"
        '
        'ComboBoxDunePath
        '
        Me.ComboBoxDunePath.FormattingEnabled = True
        Me.ComboBoxDunePath.Items.AddRange(New Object() {"storage_label://label/path", "storage_uuid://uuid/path", "smb://[user[:password]@]host/share/path", "nfs://host[:/export-path]:/path"})
        Me.ComboBoxDunePath.Location = New System.Drawing.Point(138, 73)
        Me.ComboBoxDunePath.Name = "ComboBoxDunePath"
        Me.ComboBoxDunePath.Size = New System.Drawing.Size(284, 23)
        Me.ComboBoxDunePath.TabIndex = 2
        '
        'AddFolderForm
        '
        Me.AcceptButton = Me.ButtonFolderOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.ButtonFolderCancel
        Me.ClientSize = New System.Drawing.Size(434, 159)
        Me.Controls.Add(Me.ComboBoxDunePath)
        Me.Controls.Add(Me.LabelDunePath)
        Me.Controls.Add(Me.ButtonFolderCancel)
        Me.Controls.Add(Me.ButtonFolderOK)
        Me.Controls.Add(Me.ButtonFolder)
        Me.Controls.Add(Me.LabelFolder)
        Me.Controls.Add(Me.TextBoxFolder)
        Me.Controls.Add(Me.ComboBoxFolderType)
        Me.Controls.Add(Me.LabelFolderType)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddFolderForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "_Ajouter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonFolder As System.Windows.Forms.Button
    Friend WithEvents LabelFolder As System.Windows.Forms.Label
    Friend WithEvents TextBoxFolder As System.Windows.Forms.TextBox
    Public WithEvents ComboBoxFolderType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelFolderType As System.Windows.Forms.Label
    Friend WithEvents ButtonFolderOK As System.Windows.Forms.Button
    Friend WithEvents ButtonFolderCancel As System.Windows.Forms.Button
    Friend WithEvents LabelDunePath As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDunePath As System.Windows.Forms.ComboBox

End Class
