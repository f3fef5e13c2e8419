Imports ESRI.ArcGIS.Desktop.AddIns

''' <summary>
''' OnClick has an empty body and OnUpdate is not overridden.
''' </summary>
Public Class CreateMacroBudget
    Inherits Button

    Public Sub New()

    End Sub

    Protected Overrides Sub OnClick()
    End Sub
End Class
