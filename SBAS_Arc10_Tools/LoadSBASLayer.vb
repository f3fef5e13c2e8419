Imports SBAS2001

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Runs ArcMap's Add Data command. Only when that adds layers does it load an alternative and style
''' the SBAS layers.
''' </summary>
Public Class LoadSBASLayer
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Dim theAlternative As SBAS2001.Alternative
    Dim theAltID As String
    Dim theAltName As String
    Dim strFieldName As String
    Dim strFieldValue As String
    Dim pAppROT As ESRI.ArcGIS.Framework.AppROT
    Dim pApp As ESRI.ArcGIS.Framework.IApplication
    Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Dim pMap As ESRI.ArcGIS.Carto.IMap
    Dim pLayer As ESRI.ArcGIS.Carto.ILayer
    Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
    Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
    Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
    Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
    Dim response As Object
    Dim optFlux As Object 'set default for Table OBject
    Private singletonSBAS As frmSingletonSBAS

    Public Sub New()
        singletonSBAS = frmSingletonSBAS.GetSingleton
    End Sub
    Protected Overrides Sub OnClick()
        Call LoadLayer()
    End Sub

    Private Sub LoadLayer()
        On Error GoTo ErrorHandler
        'ABOUT: Runs the Add Data command; if layers were added, loads the Alternative
        'from the first SBAS layer found and sets arrows and cell legends.

        Dim sublayerIndex As Short
        Dim lyrIndex As Short
        Dim pCommandItem As ICommandItem
        Dim pcLayer As ICompositeLayer
        Dim pGrpLayer As IGroupLayer
        Dim newLayerCount As Short
        Dim oldLayerCount As Short
        Dim pFeatureLayer As IFeatureLayer
        Dim pLayer1 As ILayer
        Dim bolIsCellLayer As Boolean
        Dim pID As UID = New UIDClass

        ' Defaults are reset before the dialog opens, so they are reset even when the user adds
        ' nothing.
        Call singletonSBAS.SetDefaultAttributes()
        pApp = singletonSBAS.App
        pDoc = pApp.Document
        pMap = pDoc.FocusMap
        'remember the layer count, then run the Add Data command
        oldLayerCount = pDoc.FocusMap.LayerCount
        pID.Value = "esriArcMapUI.AddDataCommand"
        pCommandItem = pApp.Document.CommandBars.Find(pID, False, False)
        pCommandItem.Execute()
        ' Only top-level layers are counted. A dialog that adds nothing leaves both counts equal,
        ' so nothing is loaded.
        newLayerCount = pDoc.FocusMap.LayerCount

        'only load the Alternative if layers were added
        If newLayerCount > oldLayerCount Then
            'Load Alternative from FIRST SBAS Layer Found
            Call FindSBASLayer_LoadAlt(pMap)

            'loop map's layers; check if layer is an SBAS Cell layer
            'if not a cell layer check if it is an SBAS Vector Layer and set arrow
            For lyrIndex = 0 To pMap.LayerCount - 1
                ' Every layer in the map is styled, including those present before this click.
                pLayer = pMap.Layer(lyrIndex)
                If TypeOf pLayer Is IGroupLayer Then
                    pGrpLayer = pLayer 'cast to group layer
                    pcLayer = pGrpLayer 'cast to composite layer
                    For sublayerIndex = 0 To pcLayer.Count - 1
                        pLayer1 = pcLayer.Layer(sublayerIndex)
                        ' Layers are identified by top-level and sublayer index, so these must
                        ' match the layer held in pLayer1.
                        If Check_IsSBASLayer(lyrIndex, True, sublayerIndex) Then
                            bolIsCellLayer = Check_IsCellLayer(lyrIndex, True, sublayerIndex)
                            If bolIsCellLayer = False Then
                                'set arrows
                                pFeatureLayer = pLayer1
                                Call ArrowAtEnd(pFeatureLayer)
                            ElseIf bolIsCellLayer = True Then
                                'set cell layer legend
                                Call ApplyCellLegend(pLayer1)
                            End If
                        End If 'check is sbas layer
                    Next 'loop through group layers
                Else
                    If Check_IsSBASLayer(lyrIndex, False, 0) Then
                        bolIsCellLayer = Check_IsCellLayer(lyrIndex, False, 0)
                        If bolIsCellLayer = False Then
                            'set arrows
                            pFeatureLayer = pMap.Layer(lyrIndex)
                            Call ArrowAtEnd(pFeatureLayer)
                        ElseIf bolIsCellLayer = True Then
                            'set cell layer legend
                            Call ApplyCellLegend(pLayer)
                        End If
                    End If 'test if sbas layer
                End If 'test if group layer   
            Next
        End If
        Exit Sub

' No Resume: after an error, the remaining layers stay unstyled.
ErrorHandler:
        ' This code is taken to mean the added layer is not an SBAS file, so no alternative is
        ' loaded.
        If Err.Number = -2147467259 Then
            MsgBox("Layer was not a SBAS file.  No Alternative Loaded.")
        ElseIf Err.Number = 5 Then
            ' Error 5 exits with no message.
            Exit Sub
        ElseIf Err.Number <> 59 Then
            MsgBox("Alternative File Corrupt!: Error #" & Err.Number & " Alternative Data Not Loaded.", _
                                vbCritical)
        Else
            MsgBox(Err.Description)
        End If
    End Sub


End Class
