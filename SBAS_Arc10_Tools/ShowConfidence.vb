''' <summary>
''' Calls ShowConfidenceLayer on each click; the button does nothing else.
''' </summary>
Public Class ShowConfidence
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button
    Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton

    Protected Overrides Sub OnClick()
        Call ShowConfidenceLayer()
    End Sub

End Class
