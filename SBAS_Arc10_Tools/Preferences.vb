' Toolbar button that opens a new preferences form as a modal dialog on each click.
Imports ESRI.ArcGIS.Desktop.AddIns
Imports System.Windows.Forms

Public Class Preferences
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()
    End Sub

    Protected Overrides Sub OnUpdate()
    End Sub

    Protected Overrides Sub OnClick()
        MyBase.OnClick()
        Dim F As frmPreferences
        F = New frmPreferences
        ' ShowDialog blocks until the form closes.
        F.ShowDialog()
    End Sub

End Class
