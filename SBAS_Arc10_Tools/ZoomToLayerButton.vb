' Zooms the map view to the layer chosen in the table of contents. A click clears the current tool
' and passes the ArcMap document to ZoomToActiveLayerInTOC. That method sets the view extent to
' the layer's area of interest and redraws the view.
Imports System 
Imports System.Math
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Display


Public Class ZoomToLayerButton
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()

    End Sub

    Protected Overrides Sub OnClick()
        My.ArcMap.Application.CurrentTool = Nothing

        ZoomToActiveLayerInTOC(TryCast(My.ArcMap.Application.Document, IMxDocument))
    End Sub

    Protected Overrides Sub OnUpdate()
        Enabled = My.ArcMap.Application IsNot Nothing
    End Sub


     Public Sub ZoomToActiveLayerInTOC(mxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument)

        'check table of contents view  
        If mxDocument Is Nothing Then
            Exit Sub
        End If
        Dim activeView As ESRI.ArcGIS.Carto.IActiveView = mxDocument.ActiveView
        Dim contentsView As ESRI.ArcGIS.ArcMapUI.IContentsView = mxDocument.CurrentContentsView
        Dim objSelectedItem As Object = contentsView.SelectedItem
        ' A selection that is not a layer, including no selection at all, leaves the view
        ' unchanged.
        If TypeOf objSelectedItem Is ESRI.ArcGIS.Carto.ILayer = False Then
            Exit Sub
        End If


        Dim pLayer As ESRI.ArcGIS.Carto.ILayer = TryCast(objSelectedItem, ESRI.ArcGIS.Carto.ILayer)

        activeView.Extent = pLayer.AreaOfInterest
        activeView.Refresh()
    End Sub


End Class
