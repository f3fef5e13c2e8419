Imports ESRI.ArcGIS.Desktop.AddIns

''' <summary>
''' OnClick and OnUpdate have empty bodies, so clicking this button does nothing.
''' </summary>
Public Class ArcGISAddin1
    Inherits Button

    Public Sub New()

    End Sub

    Protected Overrides Sub OnClick()
    End Sub

    Protected Overrides Sub OnUpdate()
    End Sub
End Class
