<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAbout))
        Me.PanelAbout = New System.Windows.Forms.Panel()
        Me.LinkLabelCP = New System.Windows.Forms.LinkLabel()
        Me.LinkSplitButton = New System.Windows.Forms.LinkLabel()
        Me.LinkMovieMeter = New System.Windows.Forms.LinkLabel()
        Me.LinkOFDb = New System.Windows.Forms.LinkLabel()
        Me.LabelThanksList = New System.Windows.Forms.Label()
        Me.LabelThanks = New System.Windows.Forms.Label()
        Me.LinkTVDB = New System.Windows.Forms.LinkLabel()
        Me.LinkTMDB = New System.Windows.Forms.LinkLabel()
        Me.LabelDB = New System.Windows.Forms.Label()
        Me.Link7Zip = New System.Windows.Forms.LinkLabel()
        Me.LinkXMLRPC = New System.Windows.Forms.LinkLabel()
        Me.LinkAAImageLib = New System.Windows.Forms.LinkLabel()
        Me.LinkMediaInfo = New System.Windows.Forms.LinkLabel()
        Me.LabelComponents = New System.Windows.Forms.Label()
        Me.LabelCopyright = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.PictureAbout = New System.Windows.Forms.PictureBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonDonate = New System.Windows.Forms.Button()
        Me.PanelAbout.SuspendLayout()
        CType(Me.PictureAbout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelAbout
        '
        Me.PanelAbout.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelAbout.BackColor = System.Drawing.Color.White
        Me.PanelAbout.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PanelAbout.Controls.Add(Me.LinkLabelCP)
        Me.PanelAbout.Controls.Add(Me.LinkSplitButton)
        Me.PanelAbout.Controls.Add(Me.LinkMovieMeter)
        Me.PanelAbout.Controls.Add(Me.LinkOFDb)
        Me.PanelAbout.Controls.Add(Me.LabelThanksList)
        Me.PanelAbout.Controls.Add(Me.LabelThanks)
        Me.PanelAbout.Controls.Add(Me.LinkTVDB)
        Me.PanelAbout.Controls.Add(Me.LinkTMDB)
        Me.PanelAbout.Controls.Add(Me.LabelDB)
        Me.PanelAbout.Controls.Add(Me.Link7Zip)
        Me.PanelAbout.Controls.Add(Me.LinkXMLRPC)
        Me.PanelAbout.Controls.Add(Me.LinkAAImageLib)
        Me.PanelAbout.Controls.Add(Me.LinkMediaInfo)
        Me.PanelAbout.Controls.Add(Me.LabelComponents)
        Me.PanelAbout.Controls.Add(Me.LabelCopyright)
        Me.PanelAbout.Controls.Add(Me.LabelVersion)
        Me.PanelAbout.Controls.Add(Me.PictureAbout)
        Me.PanelAbout.Location = New System.Drawing.Point(0, 0)
        Me.PanelAbout.Name = "PanelAbout"
        Me.PanelAbout.Size = New System.Drawing.Size(464, 362)
        Me.PanelAbout.TabIndex = 0
        '
        'LinkLabelCP
        '
        Me.LinkLabelCP.AutoSize = True
        Me.LinkLabelCP.Location = New System.Drawing.Point(16, 165)
        Me.LinkLabelCP.Name = "LinkLabelCP"
        Me.LinkLabelCP.Size = New System.Drawing.Size(102, 15)
        Me.LinkLabelCP.TabIndex = 20
        Me.LinkLabelCP.TabStop = True
        Me.LinkLabelCP.Text = "passion-xbmc.org"
        '
        'LinkSplitButton
        '
        Me.LinkSplitButton.AutoSize = True
        Me.LinkSplitButton.Location = New System.Drawing.Point(256, 214)
        Me.LinkSplitButton.Name = "LinkSplitButton"
        Me.LinkSplitButton.Size = New System.Drawing.Size(66, 15)
        Me.LinkSplitButton.TabIndex = 19
        Me.LinkSplitButton.TabStop = True
        Me.LinkSplitButton.Text = "SplitButton"
        '
        'LinkMovieMeter
        '
        Me.LinkMovieMeter.AutoSize = True
        Me.LinkMovieMeter.Location = New System.Drawing.Point(136, 165)
        Me.LinkMovieMeter.Name = "LinkMovieMeter"
        Me.LinkMovieMeter.Size = New System.Drawing.Size(84, 15)
        Me.LinkMovieMeter.TabIndex = 6
        Me.LinkMovieMeter.TabStop = True
        Me.LinkMovieMeter.Text = "moviemeter.nl"
        '
        'LinkOFDb
        '
        Me.LinkOFDb.AutoSize = True
        Me.LinkOFDb.Location = New System.Drawing.Point(256, 149)
        Me.LinkOFDb.Name = "LinkOFDb"
        Me.LinkOFDb.Size = New System.Drawing.Size(48, 15)
        Me.LinkOFDb.TabIndex = 5
        Me.LinkOFDb.TabStop = True
        Me.LinkOFDb.Text = "ofdb.de"
        '
        'LabelThanksList
        '
        Me.LabelThanksList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelThanksList.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelThanksList.ForeColor = System.Drawing.Color.Black
        Me.LabelThanksList.Location = New System.Drawing.Point(17, 286)
        Me.LabelThanksList.Name = "LabelThanksList"
        Me.LabelThanksList.Size = New System.Drawing.Size(423, 15)
        Me.LabelThanksList.TabIndex = 18
        Me.LabelThanksList.Text = "tester01, NORTHPIXEL, mediafan, QuietOwl, Relay2000, BlueLantern, Mr Sample"
        '
        'LabelThanks
        '
        Me.LabelThanks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelThanks.AutoSize = True
        Me.LabelThanks.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelThanks.ForeColor = System.Drawing.Color.Black
        Me.LabelThanks.Location = New System.Drawing.Point(17, 271)
        Me.LabelThanks.Name = "LabelThanks"
        Me.LabelThanks.Size = New System.Drawing.Size(69, 15)
        Me.LabelThanks.TabIndex = 17
        Me.LabelThanks.Text = "_Thanks to:"
        '
        'LinkTVDB
        '
        Me.LinkTVDB.AutoSize = True
        Me.LinkTVDB.Location = New System.Drawing.Point(136, 149)
        Me.LinkTVDB.Name = "LinkTVDB"
        Me.LinkTVDB.Size = New System.Drawing.Size(75, 15)
        Me.LinkTVDB.TabIndex = 4
        Me.LinkTVDB.TabStop = True
        Me.LinkTVDB.Text = "thetvdb.com"
        '
        'LinkTMDB
        '
        Me.LinkTMDB.AutoSize = True
        Me.LinkTMDB.Location = New System.Drawing.Point(16, 149)
        Me.LinkTMDB.Name = "LinkTMDB"
        Me.LinkTMDB.Size = New System.Drawing.Size(92, 15)
        Me.LinkTMDB.TabIndex = 3
        Me.LinkTMDB.TabStop = True
        Me.LinkTMDB.Text = "themoviedb.org"
        '
        'LabelDB
        '
        Me.LabelDB.AutoSize = True
        Me.LabelDB.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDB.ForeColor = System.Drawing.Color.Black
        Me.LabelDB.Location = New System.Drawing.Point(16, 134)
        Me.LabelDB.Name = "LabelDB"
        Me.LabelDB.Size = New System.Drawing.Size(71, 15)
        Me.LabelDB.TabIndex = 12
        Me.LabelDB.Text = "_Databases:"
        '
        'Link7Zip
        '
        Me.Link7Zip.AutoSize = True
        Me.Link7Zip.Location = New System.Drawing.Point(136, 230)
        Me.Link7Zip.Name = "Link7Zip"
        Me.Link7Zip.Size = New System.Drawing.Size(35, 15)
        Me.Link7Zip.TabIndex = 11
        Me.Link7Zip.TabStop = True
        Me.Link7Zip.Text = "7-Zip"
        '
        'LinkXMLRPC
        '
        Me.LinkXMLRPC.AutoSize = True
        Me.LinkXMLRPC.Location = New System.Drawing.Point(136, 214)
        Me.LinkXMLRPC.Name = "LinkXMLRPC"
        Me.LinkXMLRPC.Size = New System.Drawing.Size(80, 15)
        Me.LinkXMLRPC.TabIndex = 9
        Me.LinkXMLRPC.TabStop = True
        Me.LinkXMLRPC.Text = "XML-RPC.Net"
        '
        'LinkAAImageLib
        '
        Me.LinkAAImageLib.AutoSize = True
        Me.LinkAAImageLib.Location = New System.Drawing.Point(16, 230)
        Me.LinkAAImageLib.Name = "LinkAAImageLib"
        Me.LinkAAImageLib.Size = New System.Drawing.Size(72, 15)
        Me.LinkAAImageLib.TabIndex = 8
        Me.LinkAAImageLib.TabStop = True
        Me.LinkAAImageLib.Text = "AAImageLib"
        '
        'LinkMediaInfo
        '
        Me.LinkMediaInfo.AutoSize = True
        Me.LinkMediaInfo.Location = New System.Drawing.Point(16, 214)
        Me.LinkMediaInfo.Name = "LinkMediaInfo"
        Me.LinkMediaInfo.Size = New System.Drawing.Size(61, 15)
        Me.LinkMediaInfo.TabIndex = 7
        Me.LinkMediaInfo.TabStop = True
        Me.LinkMediaInfo.Text = "MediaInfo"
        '
        'LabelComponents
        '
        Me.LabelComponents.AutoSize = True
        Me.LabelComponents.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelComponents.ForeColor = System.Drawing.Color.Black
        Me.LabelComponents.Location = New System.Drawing.Point(16, 199)
        Me.LabelComponents.Name = "LabelComponents"
        Me.LabelComponents.Size = New System.Drawing.Size(85, 15)
        Me.LabelComponents.TabIndex = 6
        Me.LabelComponents.Text = "_Components:"
        '
        'LabelCopyright
        '
        Me.LabelCopyright.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelCopyright.AutoSize = True
        Me.LabelCopyright.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCopyright.ForeColor = System.Drawing.Color.Black
        Me.LabelCopyright.Location = New System.Drawing.Point(183, 339)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(269, 15)
        Me.LabelCopyright.TabIndex = 5
        Me.LabelCopyright.Text = "Freeware - Copyright © Jean Exemple 2009-2012"
        Me.LabelCopyright.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelVersion
        '
        Me.LabelVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVersion.ForeColor = System.Drawing.Color.Black
        Me.LabelVersion.Location = New System.Drawing.Point(12, 339)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(51, 15)
        Me.LabelVersion.TabIndex = 4
        Me.LabelVersion.Text = "_Version"
        '
        'PictureAbout
        '
        Me.PictureAbout.Image = CType(resources.GetObject("PictureAbout.Image"), System.Drawing.Image)
        Me.PictureAbout.Location = New System.Drawing.Point(56, 12)
        Me.PictureAbout.Name = "PictureAbout"
        Me.PictureAbout.Size = New System.Drawing.Size(352, 100)
        Me.PictureAbout.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureAbout.TabIndex = 0
        Me.PictureAbout.TabStop = False
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(377, 375)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 25)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "_OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonDonate
        '
        Me.ButtonDonate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonDonate.AutoSize = True
        Me.ButtonDonate.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ButtonDonate.Image = Global.yaDIS.My.Resources.Resources.red_heart
        Me.ButtonDonate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonDonate.Location = New System.Drawing.Point(12, 375)
        Me.ButtonDonate.Name = "ButtonDonate"
        Me.ButtonDonate.Size = New System.Drawing.Size(104, 25)
        Me.ButtonDonate.TabIndex = 1
        Me.ButtonDonate.Text = "_Faire un don"
        Me.ButtonDonate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonDonate.UseVisualStyleBackColor = True
        '
        'FormAbout
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.ButtonOK
        Me.ClientSize = New System.Drawing.Size(464, 412)
        Me.Controls.Add(Me.ButtonDonate)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.PanelAbout)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "_About"
        Me.PanelAbout.ResumeLayout(False)
        Me.PanelAbout.PerformLayout()
        CType(Me.PictureAbout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelAbout As System.Windows.Forms.Panel
    Friend WithEvents PictureAbout As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents ButtonDonate As System.Windows.Forms.Button
    Friend WithEvents Link7Zip As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkXMLRPC As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAAImageLib As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkMediaInfo As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelComponents As System.Windows.Forms.Label
    Friend WithEvents LinkTVDB As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkTMDB As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelDB As System.Windows.Forms.Label
    Friend WithEvents LabelThanksList As System.Windows.Forms.Label
    Friend WithEvents LabelThanks As System.Windows.Forms.Label
    Friend WithEvents LinkMovieMeter As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkOFDb As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkSplitButton As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelCP As System.Windows.Forms.LinkLabel
End Class
