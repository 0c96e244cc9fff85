' Declares four public combo-box fields on the setup form, which other classes can reach, and
' marks them WithEvents so methods can handle their events through Handles clauses.
Partial Public Class SetupForm
    Inherits System.Windows.Forms.Form

    Public WithEvents ComboBoxLanguage As System.Windows.Forms.ComboBox
    Public WithEvents ComboBoxMode As System.Windows.Forms.ComboBox
    Public WithEvents ComboBoxPosterRes As System.Windows.Forms.ComboBox
    Public WithEvents ComboBoxSynopsisRes As System.Windows.Forms.ComboBox

End Class
