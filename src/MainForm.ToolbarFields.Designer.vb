Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ItemReload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBoxCountries As System.Windows.Forms.TextBox
    Friend WithEvents MenuCurrency As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemEUR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemUSD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemGBP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bgwDeleteMedias As System.ComponentModel.BackgroundWorker
    Friend WithEvents ItemSearchGoogle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonPower As System.Windows.Forms.Button
    Friend WithEvents bgwDuneIP As System.ComponentModel.BackgroundWorker
    Friend WithEvents ButtonPlay As System.Windows.Forms.Button
    Friend WithEvents GroupBoxRemote As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonPrev As System.Windows.Forms.Button
    Friend WithEvents ButtonNext As System.Windows.Forms.Button
    Friend WithEvents ButtonStop As System.Windows.Forms.Button
    Friend WithEvents ButtonPause As System.Windows.Forms.Button
    Friend WithEvents ButtonFF As System.Windows.Forms.Button
    Friend WithEvents ButtonREW As System.Windows.Forms.Button
    Friend WithEvents ButtonSlow As System.Windows.Forms.Button
    Friend WithEvents LabelCertification As System.Windows.Forms.Label
    Friend WithEvents ItemTMDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemTVDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTipProcess As System.Windows.Forms.ToolTip
    Friend WithEvents MenuTools As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemResetInterface As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemFlushCache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bgwFlushCache As System.ComponentModel.BackgroundWorker
    Friend WithEvents SplitButtonSetup As wyDay.Controls.SplitButton
    Friend WithEvents SplitButtonProcess As wyDay.Controls.SplitButton
    Friend WithEvents SplitButtonExport As wyDay.Controls.SplitButton
    Friend WithEvents SplitButtonRefresh As wyDay.Controls.SplitButton
    Friend WithEvents SplitButtonType As wyDay.Controls.SplitButton
    Friend WithEvents SplitButtonStatus As wyDay.Controls.SplitButton
    Friend WithEvents LabelSynopsis As System.Windows.Forms.Label
    Friend WithEvents MenuProcess As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemProcessChange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemProcessReload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuType As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemMovies As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemSeries As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStatus As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemChecked As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemNotChecked As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemMissing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemNotProcessed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemSelectionList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitButtonTools As wyDay.Controls.SplitButton
    Friend WithEvents ToolTipSetup As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipExport As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipAdvanced As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipAbout As System.Windows.Forms.ToolTip
    Friend WithEvents SplitButtonAbout As wyDay.Controls.SplitButton
    Friend WithEvents MenuAbout As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemDonate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTipApply As System.Windows.Forms.ToolTip

    Private WithEvents ComboBoxResolution As System.Windows.Forms.ComboBox

    Private WithEvents ComboBoxAspect As System.Windows.Forms.ComboBox

End Class
