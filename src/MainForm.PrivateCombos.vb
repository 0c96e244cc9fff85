' Adds two combo box fields to the main form, declared WithEvents so handlers can attach through
' Handles clauses.
#Region "Imports"

Imports System.ComponentModel
Imports AAImageLib
Imports Microsoft.Win32

#End Region ' Imports

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "MainForm Form Designer Variables"

    Private WithEvents ComboBoxFrameRate As ComboBox
    Private WithEvents ComboBoxChannels As ComboBox

#End Region ' MainForm Form Designer Variables

End Class
