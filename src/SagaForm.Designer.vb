<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SagaForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SagaForm))
        Me.TextBoxName = New System.Windows.Forms.TextBox()
        Me.TextBoxSortName = New System.Windows.Forms.TextBox()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.LabelSortName = New System.Windows.Forms.Label()
        Me.ListBoxMembers = New System.Windows.Forms.ListBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.PictureBoxPoster = New System.Windows.Forms.PictureBox()
        Me.PictureBoxFanart = New System.Windows.Forms.PictureBox()
        Me.LabelMembers = New System.Windows.Forms.Label()
        Me.LabelFanart = New System.Windows.Forms.Label()
        Me.LabelPoster = New System.Windows.Forms.Label()
        Me.MenuMember = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTipImage = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBoxPoster, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxFanart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBoxName
        '
        Me.TextBoxName.Location = New System.Drawing.Point(12, 27)
        Me.TextBoxName.Name = "TextBoxName"
        Me.TextBoxName.Size = New System.Drawing.Size(180, 23)
        Me.TextBoxName.TabIndex = 0
        '
        'TextBoxSortName
        '
        Me.TextBoxSortName.Location = New System.Drawing.Point(198, 27)
        Me.TextBoxSortName.Name = "TextBoxSortName"
        Me.TextBoxSortName.Size = New System.Drawing.Size(180, 23)
        Me.TextBoxSortName.TabIndex = 1
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(9, 11)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(97, 15)
        Me.LabelName.TabIndex = 2
        Me.LabelName.Text = "_Nom de la saga:"
        '
        'LabelSortName
        '
        Me.LabelSortName.AutoSize = True
        Me.LabelSortName.Location = New System.Drawing.Point(195, 11)
        Me.LabelSortName.Name = "LabelSortName"
        Me.LabelSortName.Size = New System.Drawing.Size(72, 15)
        Me.LabelSortName.TabIndex = 3
        Me.LabelSortName.Text = "_Nom de tri:"
        '
        'ListBoxMembers
        '
        Me.ListBoxMembers.AllowDrop = True
        Me.ListBoxMembers.FormattingEnabled = True
        Me.ListBoxMembers.ItemHeight = 15
        Me.ListBoxMembers.Location = New System.Drawing.Point(12, 73)
        Me.ListBoxMembers.Name = "ListBoxMembers"
        Me.ListBoxMembers.Size = New System.Drawing.Size(180, 169)
        Me.ListBoxMembers.TabIndex = 4
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(476, 261)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 5
        Me.ButtonOK.Text = "_OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(557, 261)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 6
        Me.ButtonCancel.Text = "_Annuler"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'PictureBoxPoster
        '
        Me.PictureBoxPoster.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBoxPoster.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxPoster.ErrorImage = My.Resources.Resources.delete_image_small
        Me.PictureBoxPoster.Location = New System.Drawing.Point(198, 73)
        Me.PictureBoxPoster.Name = "PictureBoxPoster"
        Me.PictureBoxPoster.Size = New System.Drawing.Size(127, 169)
        Me.PictureBoxPoster.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxPoster.TabIndex = 7
        Me.PictureBoxPoster.TabStop = False
        '
        'PictureBoxFanart
        '
        Me.PictureBoxFanart.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBoxFanart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxFanart.ErrorImage = My.Resources.Resources.delete_image_small
        Me.PictureBoxFanart.Location = New System.Drawing.Point(331, 73)
        Me.PictureBoxFanart.Name = "PictureBoxFanart"
        Me.PictureBoxFanart.Size = New System.Drawing.Size(300, 169)
        Me.PictureBoxFanart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxFanart.TabIndex = 8
        Me.PictureBoxFanart.TabStop = False
        '
        'LabelMembers
        '
        Me.LabelMembers.AutoSize = True
        Me.LabelMembers.Location = New System.Drawing.Point(9, 57)
        Me.LabelMembers.Name = "LabelMembers"
        Me.LabelMembers.Size = New System.Drawing.Size(120, 15)
        Me.LabelMembers.TabIndex = 9
        Me.LabelMembers.Text = "_Membres de la saga:"
        '
        'LabelFanart
        '
        Me.LabelFanart.AutoSize = True
        Me.LabelFanart.Location = New System.Drawing.Point(328, 57)
        Me.LabelFanart.Name = "LabelFanart"
        Me.LabelFanart.Size = New System.Drawing.Size(48, 15)
        Me.LabelFanart.TabIndex = 10
        Me.LabelFanart.Text = "_Fanart:"
        '
        'LabelPoster
        '
        Me.LabelPoster.AutoSize = True
        Me.LabelPoster.Location = New System.Drawing.Point(195, 57)
        Me.LabelPoster.Name = "LabelPoster"
        Me.LabelPoster.Size = New System.Drawing.Size(59, 15)
        Me.LabelPoster.TabIndex = 11
        Me.LabelPoster.Text = "_Jaquette:"
        '
        'MenuMember
        '
        Me.MenuMember.Name = "MenuMember"
        Me.MenuMember.Size = New System.Drawing.Size(61, 4)
        '
        'SagaForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(644, 296)
        Me.Controls.Add(Me.LabelPoster)
        Me.Controls.Add(Me.LabelFanart)
        Me.Controls.Add(Me.LabelMembers)
        Me.Controls.Add(Me.PictureBoxFanart)
        Me.Controls.Add(Me.PictureBoxPoster)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ListBoxMembers)
        Me.Controls.Add(Me.LabelSortName)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TextBoxSortName)
        Me.Controls.Add(Me.TextBoxName)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SagaForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "_Editer la saga"
        CType(Me.PictureBoxPoster, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxFanart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSortName As System.Windows.Forms.TextBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents LabelSortName As System.Windows.Forms.Label
    Friend WithEvents ListBoxMembers As System.Windows.Forms.ListBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents PictureBoxPoster As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxFanart As System.Windows.Forms.PictureBox
    Friend WithEvents LabelMembers As System.Windows.Forms.Label
    Friend WithEvents LabelFanart As System.Windows.Forms.Label
    Friend WithEvents LabelPoster As System.Windows.Forms.Label
    Friend WithEvents MenuMember As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolTipImage As System.Windows.Forms.ToolTip
End Class
