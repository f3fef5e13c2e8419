''' <summary>
''' Opens a new frmRemoveMacro window on each click; the button holds no state besides the shared
''' singleton.
''' </summary>
Public Class RemoveMacroBudget
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button
Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton
    Public Sub New()

    End Sub

    Protected Overrides Sub OnClick()
        Dim newMacroRemove As frmRemoveMacro
        newMacroRemove = New frmRemoveMacro
        newMacroRemove.Show()
    End Sub

End Class
