Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

Imports SBAS2001

Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.ArcMapUI

''' <summary>
''' Button for editing budget cell values. A click runs EditCell.
''' </summary>
Public Class EdiValues
    Inherits Button

    Private singletonSBAS As frmSingletonSBAS

    Public Sub New()
        singletonSBAS = frmSingletonSBAS.GetSingleton
    End Sub

    Protected Overrides Sub OnClick()
        Call EditCell()
    End Sub

    ''' <summary>
    ''' Writes to the debug output, for each layer the UID filter returns from the singleton's map,
    ''' the layer name when it contains Cell and then the OID of each selected feature.
    ''' </summary>
    Sub DebugPrintSelection()
        Dim pMxDoc As IMxDocument
        Dim pEnumLayer As IEnumLayer
        Dim pL As ILayer
        Dim pFeature As IFeature
        Dim pFC As IFeatureClass
        Dim pFeatLayer As IFeatureLayer
        Dim pFeatSel As IFeatureSelection
        Dim pFselSet As ISelectionSet
        Dim pID As IUID = New UIDClass
        Dim pCur As IFeatureCursor
        pMxDoc = singletonSBAS.Doc

        ' Map.Layers returns only layers matching this UID, and the True argument makes it descend
        ' into group layers.
        pID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
        Try
            pEnumLayer = singletonSBAS.Map.Layers(pID, True)
            pEnumLayer.Reset()
            pL = pEnumLayer.Next
            Do Until pL Is Nothing
                ' InStr gives the 1-based match position or 0, and 0 equals Nothing, so a name
                ' like Sand Cells (6) prints while Rivers (0) does not.
                If InStr(pL.Name, "Cell") <> Nothing Then
                    Debug.Print(pL.Name)
                End If
                ' Selected OIDs print for every returned layer, whatever its name.
                pFeatLayer = pL
                pFeatSel = pFeatLayer
                pFselSet = pFeatSel.SelectionSet
                pFselSet.Search(Nothing, False, pCur)
                pFeature = pCur.NextFeature
                Do While Not pFeature Is Nothing
                    Debug.Print(pFeature.OID)
                    pFeature = pCur.NextFeature
                Loop
                pL = pEnumLayer.Next
            Loop
        Catch ex As Exception
            MsgBox("Err: " & ex.Message, vbCritical, "Edit Values")
        End Try
    End Sub

    Protected Overrides Sub OnUpdate()
    End Sub
End Class
