''' <summary>
''' Resets the shared singleton's default attributes on each click, then opens a new frmConfidence
''' window.
''' </summary>
Public Class SetConfidenceLevel
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button
Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()

    Protected Overrides Sub OnClick()
        Call singletonSBAS.SetDefaultAttributes()
        
        Dim newfrmConfidence As New frmConfidence
        newfrmConfidence.Show()
 End Sub

End Class
