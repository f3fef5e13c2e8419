' Edits the sediment-budget cells and flux arrows selected in the ArcMap map, and keeps the
' SBAS2001 alternative model and the feature attributes in step. EditCell is the entry point. It
' passes polyline layers to EditFlux. For one selected polygon it finds or creates the model cell,
' links each intersecting flux of the same alternative through EditSinkSource, opens the property
' dialog and writes the results back. After an accepted dialog, both paths reach EditFluxLinks,
' which relinks the flux to every intersecting cell through EditFluxLinksAttributes. Module-level
' fields carry the map, the current feature, the cell and scratch geometry between these calls,
' and SpatialQuery supplies every intersect cursor.
Imports System.Windows.Forms
Imports SBAS_Arc10_Tools.frmSingletonSBAS
Imports SBAS_Arc10_Tools.modCommon
Imports SBAS_Arc10_Tools.modCheckValues
Imports SBAS_Arc10_Tools.ErrorHandling
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports SBAS2001

''' <summary>
''' Every routine here shares the module fields. EditCell and EditFlux fill pApp, pDoc, pMap and the
''' current feature, and the helper routines read or overwrite them, so what a call sees depends on
''' which routines ran before it.
''' </summary>
Module modSBASEdit

    'Define globals
    Private pAppROT As ESRI.ArcGIS.Framework.AppROT
    Private pApp As ESRI.ArcGIS.Framework.IApplication
    Private pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private pMap As ESRI.ArcGIS.Carto.IMap
    Private pLayer As ESRI.ArcGIS.Carto.ILayer
    ''' <summary>
    ''' EditFlux reuses this single UID to look up the editor extension by its class ID.
    ''' </summary>
    Private pID As New ESRI.ArcGIS.esriSystem.UID
    Private strLayer As String
    Private pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
    Private pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Private pFeatSelection As ESRI.ArcGIS.Carto.IFeatureSelection
    Private pFeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
    Private pFeature As ESRI.ArcGIS.Geodatabase.IFeature
    Private pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
    Private pCFeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
    Private pCFeature As ESRI.ArcGIS.Geodatabase.IFeature
    Private ci As String
    Private pQFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
    Private pTable As ESRI.ArcGIS.Geodatabase.ITable
    Private pRow As ESRI.ArcGIS.Geodatabase.IRow
    Private pCursor As ESRI.ArcGIS.Geodatabase.ICursor
    ''' <summary>
    ''' The single shared form instance supplies the application, the document, the SBAS model
    ''' object and the configured attribute field names that every FindField call here uses.
    ''' </summary>
    Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()
    Private status As Boolean
    ''' <summary>
    ''' Receives the outcome of the SBAS property dialogs. Only the value 1 is treated as an
    ''' accepted edit, after which attributes and links are rewritten.
    ''' </summary>
    Private result As Short
    ''' <summary>
    ''' Scratch geometry shared by EditSinkSource and EditFluxLinksAttributes: pCurve holds the flux
    ''' line, pSinkFlux its from-point and pSourceFlux its to-point for the Within tests against a
    ''' cell polygon.
    ''' </summary>
    Private pCurve As ESRI.ArcGIS.Geometry.ICurve
    Private pRelFlux As ESRI.ArcGIS.Geometry.IRelationalOperator
    Private pRelCell As ESRI.ArcGIS.Geometry.IRelationalOperator
    Private pRelationalOperator As ESRI.ArcGIS.Geometry.IRelationalOperator
    Private pSinkFlux As ESRI.ArcGIS.Geometry.IRelationalOperator
    Private pSourceFlux As ESRI.ArcGIS.Geometry.IRelationalOperator
    Private pPoint As ESRI.ArcGIS.Geometry.IPoint
    Private pTPoint As ESRI.ArcGIS.Geometry.IPoint
    Private pFields As ESRI.ArcGIS.Geodatabase.IFields
    ''' <summary>
    ''' EditCell stores the resolved alternative, cell and cell ID here, and CycleRelatedFlux later
    ''' reads theCell from this field rather than from a parameter.
    ''' </summary>
    Private theAlternative As SBAS2001.Alternative
    Private theCell As SBAS2001.Cell
    Private theFlux As SBAS2001.Flux
    Private strCellID As String

    ''' <summary>
    ''' Edits the feature selected in the table of contents. The first feature of the layer's whole
    ''' class decides the geometry: polylines go to EditFlux and polygons are edited as a cell.
    ''' Exactly one polygon must be selected. Its cell is found or created in the alternative named
    ''' by its alternative-ID field, and flux links are rebuilt. Then the cell or macro-cell dialog
    ''' runs; on acceptance the residual and related values are written back, and the alternative is
    ''' autosaved.
    ''' </summary>
    Public Sub EditCell()

        On Error GoTo ErrHandler

        Dim theSelectedLayer As ESRI.ArcGIS.Carto.ILayer
        Dim theSBASLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pExtensionUID As ESRI.ArcGIS.esriSystem.UID
        Dim pEdit As ESRI.ArcGIS.Editor.IEditor
        Dim i As Short
        Dim j As Short
        Dim parsefld As Short
        Dim strAltID As String
        Dim s1 As Object
        Dim pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        Dim m As Short
        Dim k As Short
        ' This local cursor hides the module field of the same name, so the cursor EditCell works
        ' with is not visible to other routines.
        Dim pFeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pNewFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pCFeatureCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pNewFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pNewFeature As ESRI.ArcGIS.Geodatabase.IFeature

        ' These resets mean each run starts without leftover state. If the layer is rejected,
        ' pFeatLayer and theCell stay Nothing, so the later theCell.IsParentCell call raises error
        ' 91, which the handler treats as a silent exit.
        pExtensionUID = New ESRI.ArcGIS.esriSystem.UID
        pFeatCur = Nothing
        pFeatLayer = Nothing
        theCell = Nothing

        pApp = singletonSBAS.App
        pExtensionUID.Value = "esriEditor.Editor"
        pEdit = pApp.FindExtensionByCLSID(pExtensionUID)
        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap
        theSelectedLayer = pDoc.SelectedLayer

        If theSelectedLayer Is Nothing Then ' no layer selected, inform user
            MsgBox("Please select a layer in the Table of Contents.", vbInformation, "Select Layer")
            Exit Sub
        End If

        If Not TypeOf theSelectedLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            MsgBox("Please select a vector sediment budget layer in the Table of Contents.", vbInformation, "Select Layer")
            Exit Sub
        End If

        ' The layer ID is either a plain map index or "group.child". For example, "2.1" splits
        ' into parsefld 2 and m 1, meaning child 1 of the group layer at map position 2. InStr
        ' returns 0 when there is no dot.
        j = InStr(GetIDofSelectedLayer(theSelectedLayer), ".")

        If j = 0 Then
            ' A top-level layer is kept only when Check_IsSBASLayer accepts its ID; otherwise
            ' pFeatLayer stays Nothing.
            If Check_IsSBASLayer(GetIDofSelectedLayer(theSelectedLayer), False, 0) Then
                pFeatLayer = theSelectedLayer
            End If
        Else
            s1 = Split(GetIDofSelectedLayer(theSelectedLayer), ".")
            ' Assigning the Object parts to Short variables converts the text to numbers. A
            ' non-numeric part raises error 13, on which the handler exits without a message.
            parsefld = s1(0)
            m = s1(1)

            ' The group layer is reached through ICompositeLayer to get its child, and
            ' Check_IsSBASLayer is given both the group index and the child index.
            pGroupLayer = pDoc.FocusMap.Layer(parsefld)
            pCompLayer = pGroupLayer
            theSBASLayer = pCompLayer.Layer(m)
            If Check_IsSBASLayer(parsefld, True, m) Then
                pFeatLayer = theSBASLayer
            End If
        End If

        If Not pFeatLayer Is Nothing Then
            pFeatClass = pFeatLayer.FeatureClass
            ' The geometry type is read from the first feature of the entire class, not the
            ' selection. An empty class leaves pFeature Nothing and ends in a silent error-91
            ' exit. A geometry other than polyline or polygon matches no case.
            pFeatCur = pFeatClass.Search(Nothing, False)
            pFeature = pFeatCur.NextFeature
            Select Case pFeature.Shape.GeometryType
                Case esriGeometryType.esriGeometryPolyline
                    EditFlux()
                    Exit Sub
                Case esriGeometryType.esriGeometryPolygon
                    ' On the polygon path the selection is scanned once with a recycling cursor
                    ' only to count features. It is then searched again without recycling, so the
                    ' single feature can be stored and kept across the later calls.
                    pFeatSelection = pFeatLayer
                    pSelectionSet = pFeatSelection.SelectionSet
                    pSelectionSet.Search(Nothing, True, pFeatCur)
                    pFeature = pFeatCur.NextFeature
                    If pFeature Is Nothing Then   'if no features in featurecursor, inform user
                        MsgBox("Please select a Littoral Cell to edit and try again.", vbInformation, "Select Cell Layer")
                        Exit Sub
                    End If
                    k = 0
                    Do While Not pFeature Is Nothing   'enumerate selected cell attributes
                        k = k + 1
                        pFeature = pFeatCur.NextFeature
                    Loop
                    ' k counts the selected features. A value such as 2 aborts with the selection
                    ' cleared, so the user has to reselect one cell.
                    If k > 1 Then  ' if multiple features selected, inform user
                        MsgBox("More than one Cell feature has been selected.  Please select only 1 feature.", vbCritical, "Feature Selection")
                        Call ClearSelection()
                        k = 0
                        Exit Sub
                    End If
                    pSelectionSet.Search(Nothing, False, pFeatCur)  'otherwise, get selected feature, check for macro container
                    pFeature = pFeatCur.NextFeature
                    ' The alternative and cell IDs come from the feature's configured ID fields.
                    ' SetCurrentAlternative returns Nothing when the loaded model has no matching
                    ' alternative, and the edit stops.
                    strAltID = pFeature.Value(pFeatCur.FindField(singletonSBAS.AltIDFld))
                    strCellID = pFeature.Value(pFeatCur.FindField(singletonSBAS.IDFld))
                    theAlternative = singletonSBAS.SBAS.SetCurrentAlternative(strAltID)
                    If theAlternative Is Nothing Then
                        MsgBox("Sorry, the loaded Alternative file does not match that used to create the selected shapefile.", vbCritical, "File Not Found")
                        Exit Sub
                    End If
                    theCell = theAlternative.GetCell(strCellID)
                    ' A cell that is already in the model and belongs to a standalone shape gets a
                    ' placement and a removal entry added each time this runs.
                    If Not theCell Is Nothing AndAlso Check_StandAloneShape(pFeatClass) Then
                        theAlternative.GetCell(theCell.Id).AddPlacement()
                        theAlternative.GetCell(theCell.Id).AddRemoval()
                    End If
                    ' A feature with no matching model cell gets a new cell named from its name
                    ' field, with placement and removal entries. The new ID is stored back into
                    ' the feature so later lookups find it.
                    If theCell Is Nothing Then
                        strCellID = theAlternative.CreateCell(pFeature.Value(pFeatCur.FindField(singletonSBAS.NameFld)), True)
                        theCell = theAlternative.GetCell(strCellID)
                        theAlternative.GetCell(strCellID).AddPlacement()
                        theAlternative.GetCell(strCellID).AddRemoval()
                        pFeature.Value((pFeatCur.FindField(singletonSBAS.IDFld))) = strCellID
                        pFeature.Store()
                    End If
                    ' Only a cell not collapsed into a macro is edited. Each flux layer, top-level
                    ' or inside a group, is searched for arrows intersecting the cell polygon.
                    ' Each arrow of the same alternative is linked to the cell by EditSinkSource,
                    ' and then the cell residual is stored.
                    If Not theCell.IsCollapsedCell Then
                        For i = 0 To pMap.LayerCount - 1  'cell is not part of a macro, check for same cells in micro layers
                            If TypeOf pMap.Layer(i) Is ESRI.ArcGIS.Carto.IGroupLayer Then
                                pGroupLayer = pMap.Layer(i)
                                pCompLayer = pGroupLayer
                                For j = 0 To pCompLayer.Count - 1
                                    theSBASLayer = pCompLayer.Layer(j)
                                    ' Inside a group, i and j together identify the child layer
                                    ' for Check_IsFluxLayer. The intersect cursor is flushed once
                                    ' that layer's arrows have been visited.
                                    If Check_IsFluxLayer(i, True, j) Then
                                        pNewFeatureLayer = theSBASLayer
                                        pNewFC = pNewFeatureLayer.FeatureClass
                                        pCFeatureCur = SpatialQuery(pNewFC, pFeature.Shape, esriSpatialRelEnum.esriSpatialRelIntersects)
                                        pNewFeature = pCFeatureCur.NextFeature
                                        Do Until pNewFeature Is Nothing
                                            If pNewFeature.Value(pCFeatureCur.FindField(singletonSBAS.AltIDFld)) = strAltID Then
                                                Call EditSinkSource(pCFeatureCur, pNewFeature, pFeature, theCell, theAlternative)
                                                Call StoreResidualbyCell(pFeature, pFeatCur, strCellID, theAlternative)
                                            End If
                                            pNewFeature = pCFeatureCur.NextFeature
                                        Loop
                                        pCFeatureCur.Flush()
                                    End If
                                Next
                            Else
                                If Check_IsFluxLayer(i, False, 0) Then
                                    pNewFeatureLayer = pMap.Layer(i)
                                    pNewFC = pNewFeatureLayer.FeatureClass
                                    pCFeatureCur = SpatialQuery(pNewFC, pFeature.Shape, esriSpatialRelEnum.esriSpatialRelIntersects)
                                    pNewFeature = pCFeatureCur.NextFeature
                                    Do Until pNewFeature Is Nothing
                                        If pNewFeature.Value(pCFeatureCur.FindField(singletonSBAS.AltIDFld)) = strAltID Then
                                            Call EditSinkSource(pCFeatureCur, pNewFeature, pFeature, theCell, theAlternative)
                                            Call StoreResidualbyCell(pFeature, pFeatCur, strCellID, theAlternative)
                                        End If
                                        pNewFeature = pCFeatureCur.NextFeature
                                    Loop
                                    pCFeatureCur.Flush()
                                End If
                            End If
                        Next
                    Else
                        MsgBox("The selected cell is linked to a Macro Budget.  To edit values for this cell, " & vbCrLf & _
                                 "first delete the Macro Budget cell which contains this feature.", vbInformation, "Related Macro Budget")
                        Exit Sub
                    End If
            End Select
        End If

        'at this point we should have an Alternative, a Cell, and a Feature that contains _Flux information
        'if this cell is a Parent within a Macro, we need to call a different subroutine

        If theCell.IsParentCell Then
            ' A parent macro cell opens the collapsed-cell dialog and any other cell opens the
            ' ordinary one. Both report the user's choice through result.
            Call singletonSBAS.SBAS.EditCollapsedCellProps(strCellID, result)
        Else
            Call singletonSBAS.SBAS.EditCellProps(strCellID, result)
        End If

        ' When the residual field name is still unset, the default attribute field names are
        ' loaded before any FindField below uses them.
        If singletonSBAS.ResidualFld = "" Then Call singletonSBAS.InitDefaultFeatureClassAttributes()

        If result = 1 Then
            ' The residual is always written back; DV, removal and placement are written only for
            ' non-standalone shapes. EditRelatedCellFluxValues then relinks every intersecting
            ' flux, so the other cells those arrows touch get their links and residuals stored
            ' again.
            parsefld = pFeatCur.FindField(singletonSBAS.ResidualFld)
            pFeature.Value(parsefld) = theAlternative.GetCell(strCellID).Residual
            If Not Check_StandAloneShape(pFeatClass) Then
                pFeature.Value(pFeatCur.FindField(singletonSBAS.DVFld)) = theAlternative.GetCell(strCellID).dv
                pFeature.Value(pFeatCur.FindField(singletonSBAS.RemoveFld)) = theAlternative.GetCell(strCellID).Removal
                pFeature.Value(pFeatCur.FindField(singletonSBAS.PlacementFld)) = theAlternative.GetCell(strCellID).Placement
            End If
            pFeature.Store()
            Call EditRelatedCellFluxValues(pMap, pFeatClass, pFeature, theAlternative)
        End If

        'now update any attributes of polygon/flux that have changed during editing

        Call UpdateFluxAttribute(pFeatLayer, theAlternative.Id, pFeature)

        ' The view is refreshed, pending writes are flushed, and the cell legend is reapplied to
        ' the selected layer before the alternative is autosaved.
        pDoc.ActiveView.Refresh()
        pFeatCur.Flush()
        pFeatCur = Nothing
        Call ApplyCellLegend(theSelectedLayer)
        pDoc.ActiveView.Refresh()
        Call AutoSaveAlternative(theAlternative.Id)

        Exit Sub

ErrHandler:
        ' Errors 91 (object not set) and 13 (type mismatch) end the edit without a message. They
        ' cover cases such as an empty class, a non-numeric layer ID or a rejected layer.
        If Err.Number = 91 Or Err.Number = 13 Then Exit Sub
        If Err.Number = 2177220971 Then 'layer in toc no long exists in data frame.  Cannot determine ID. (most likely deleted at some point)
            MsgBox("A Layer that was used to create this sediment budget does not exist in the table of contents.  Please add in this missing layer and try again.", vbCritical, "Missing Budget Layer")
            Exit Sub
        End If
        WriteErrorMsg(Err.Number, Err.Description, "EditCell")

    End Sub

    ''' <summary>
    ''' Repeats EditCell's flux-linking walk for a given cell feature. Every flux layer in the map
    ''' is searched for arrows intersecting pFeature; each arrow of the alternative is linked and
    ''' the residual stored. It reads the module's pMap and theCell, so they must already be set. It
    ''' has no error handler, so failures reach the caller.
    ''' </summary>
    Public Sub CycleRelatedFlux(ByRef pFeature As ESRI.ArcGIS.Geodatabase.IFeature, ByRef pFeatureCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor, ByRef strCellID As String, ByRef theAlternative As SBAS2001.Alternative)

        Dim p, i As Short
        Dim pNewFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pCFeatureCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pNewFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pNewFeature As ESRI.ArcGIS.Geodatabase.IFeature
        ' Declared as Object, so the group layer's count and Layer members are called through late
        ' binding.
        Dim pCompLayer As Object
        Dim pLayer As Object
        ' Compared with the alternative-ID field of each arrow, so arrows belonging to other
        ' alternatives in the same layer are skipped.
        Dim strAltID As Object = theAlternative.Id

        For i = 0 To pMap.LayerCount - 1
            If TypeOf pMap.Layer(i) Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pLayer = pMap.Layer(i)
                pCompLayer = pLayer
                For p = 0 To pCompLayer.count - 1
                    pLayer = pCompLayer.Layer(p)
                    If Check_IsFluxLayer(i, True, p) Then
                        pNewFeatureLayer = pLayer
                        pNewFC = pNewFeatureLayer.FeatureClass
                        pCFeatureCur = SpatialQuery(pNewFC, pFeature.Shape, esriSpatialRelEnum.esriSpatialRelIntersects)
                        pNewFeature = pCFeatureCur.NextFeature
                        Do Until pNewFeature Is Nothing
                            If pNewFeature.Value(pCFeatureCur.FindField(singletonSBAS.AltIDFld)) = strAltID Then
                                Call EditSinkSource(pCFeatureCur, pNewFeature, pFeature, theCell, theAlternative)
                                Call StoreResidualbyCell(pFeature, pFeatureCur, strCellID, theAlternative)
                            End If
                            pNewFeature = pCFeatureCur.NextFeature
                        Loop
                        pCFeatureCur.Flush()
                    End If
                Next
            Else
                If Check_IsFluxLayer(i, False, 0) Then
                    pNewFeatureLayer = pMap.Layer(i)
                    pNewFC = pNewFeatureLayer.FeatureClass
                    pCFeatureCur = SpatialQuery(pNewFC, pFeature.Shape, esriSpatialRelEnum.esriSpatialRelIntersects)
                    pNewFeature = pCFeatureCur.NextFeature
                    Do Until pNewFeature Is Nothing
                        If pNewFeature.Value(pCFeatureCur.FindField(singletonSBAS.AltIDFld)) = strAltID Then
                            Call EditSinkSource(pCFeatureCur, pNewFeature, pFeature, theCell, theAlternative)
                            Call StoreResidualbyCell(pFeature, pFeatureCur, strCellID, theAlternative)
                        End If
                        pNewFeature = pCFeatureCur.NextFeature
                    Loop
                    pCFeatureCur.Flush()
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' After a cell edit, finds each flux arrow in any flux layer that intersects the cell polygon.
    ''' For arrows of the same alternative it calls EditFluxLinks, which relinks that flux to all
    ''' the cells it touches. Selectability is narrowed to SBAS layers for the walk and opened to
    ''' all layers afterwards.
    ''' </summary>
    Public Sub EditRelatedCellFluxValues(ByRef pMap As ESRI.ArcGIS.Carto.IMap, _
                                            ByRef pCellFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                            ByRef pCellFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                                            ByRef theAlternative As SBAS2001.Alternative)

        On Error GoTo ErrHandler

        Call SetSelectableSBASLayers()

        Dim i, j As Short
        Dim pCompositeLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        Dim pIntersectFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pIntersectFeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pNewFeature As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer
        Dim otherFlux As SBAS2001.Flux
        Dim strOtherFluxID As String
        Dim strAltID As String = theAlternative.Id

        For i = 0 To pMap.LayerCount - 1
            If TypeOf pMap.Layer(i) Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pMap.Layer(i)
                pCompositeLayer = pGroupLayer
                For j = 0 To pCompositeLayer.Count - 1
                    pLayer = pCompositeLayer.Layer(j)
                    If Check_IsFluxLayer(i, True, j) Then
                        pFeatLayer = pLayer
                        pIntersectFC = pFeatLayer.FeatureClass
                        pIntersectFeatCur = SpatialQuery(pIntersectFC, pCellFeature.Shape, esriSpatialRelEnum.esriSpatialRelIntersects)
                        pNewFeature = pIntersectFeatCur.NextFeature
                        Do Until pNewFeature Is Nothing
                            ' otherFlux is the model flux whose ID matches the arrow's ID field.
                            ' It is looked up before the alternative check.
                            strOtherFluxID = pNewFeature.Value(pIntersectFeatCur.FindField(singletonSBAS.IDFld))
                            otherFlux = theAlternative.GetFlux(strOtherFluxID)
                            If pNewFeature.Value(pIntersectFeatCur.FindField(singletonSBAS.AltIDFld)) = strAltID Then
                                ' EditFluxLinks ends by refreshing the view and clearing the
                                ' selection, so this happens once per matching arrow.
                                Call EditFluxLinks(theAlternative, otherFlux, pNewFeature)
                            End If
                            pNewFeature = pIntersectFeatCur.NextFeature
                        Loop
                        pIntersectFeatCur.Flush()
                    End If
                Next
            Else
                If Check_IsFluxLayer(i, False, 0) Then
                    pFeatLayer = pMap.Layer(i)
                    pIntersectFC = pFeatLayer.FeatureClass
                    pIntersectFeatCur = SpatialQuery(pIntersectFC, pCellFeature.Shape, esriSpatialRelEnum.esriSpatialRelIntersects)
                    pNewFeature = pIntersectFeatCur.NextFeature
                    Do Until pNewFeature Is Nothing
                        strOtherFluxID = pNewFeature.Value(pIntersectFeatCur.FindField(singletonSBAS.IDFld))
                        otherFlux = theAlternative.GetFlux(strOtherFluxID)
                        If pNewFeature.Value(pIntersectFeatCur.FindField(singletonSBAS.AltIDFld)) = strAltID Then
                            Call EditFluxLinks(theAlternative, otherFlux, pNewFeature)
                        End If
                        pNewFeature = pIntersectFeatCur.NextFeature
                    Loop
                    pIntersectFeatCur.Flush()
                End If
            End If
        Next

        Call SetSelectableAllLayers()

        Exit Sub

ErrHandler:
        WriteErrorMsg(Err.Number, Err.Description, "EditRelatedCellFluxValues")

    End Sub

    ''' <summary>
    ''' Asks the user to remove the macro cell that contains the given cell. On Yes, the parent ID
    ''' from GetParentCellID is removed from the alternative and the alternative is autosaved; any
    ''' other answer leaves everything unchanged. strCellID is ByRef and is overwritten with the
    ''' cell's ToString text, so the caller's variable changes.
    ''' </summary>
    Public Sub ModifyMacro(ByRef strCellID As String, ByRef theAlternative As SBAS2001.Alternative)

        Dim strAltID, strParentID As String
        Dim Delete As Boolean

        strAltID = theAlternative.Id
        strCellID = theAlternative.GetCell(strCellID).ToString
        Delete = True
        Dim answer As Object = MsgBox("To edit this cell, the Parent Macro Cell must be " & _
                                        "deleted from the Alternative.  Proceed?", _
                                        MsgBoxStyle.YesNo, "Remove Macro Budget")
        ' answer holds the MsgBoxResult boxed as Object, and only Yes goes on to the removal.
        Select Case answer
            Case MsgBoxResult.Yes
                strParentID = GetParentCellID(strAltID, strCellID, Delete, theAlternative)
                theAlternative.RemoveCell(strParentID)
            Case Else
                MsgBox("This cell is part of a Macro Budget and cannot be edited!", MsgBoxStyle.Critical)
                Exit Sub
        End Select
        AutoSaveAlternative(theAlternative.Id)

    End Sub

    ''' <summary>
    ''' Links one flux arrow to one cell in the model by where the arrow's endpoints fall. The model
    ''' flux is found by the arrow's ID field, or created from its name field with the new ID stored
    ''' back. The from-point is tested as the sink end and the to-point as the source end. The
    ''' flux's Q value is then written to the arrow.
    ''' </summary>
    Public Sub EditSinkSource(ByRef theFluxFeatureCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor, _
                                ByRef theFluxFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                                ByRef theCellFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                                ByRef theCell As SBAS2001.Cell, _
                                ByRef theAlternative As SBAS2001.Alternative)

        On Error GoTo ErrHandler

        ' A cell collapsed into a macro gets no link here; a parent macro cell does, as EditFlux
        ' links an arrow to the macro cell the user chose.
        If theCell.IsCollapsedCell Then Exit Sub
        Dim flxcol, flxname As Int16
        Dim strFluxid As String
        Dim theFlux As SBAS2001.Flux
        Dim status As Boolean
        Dim pRelationalOperator As ESRI.ArcGIS.Geometry.IRelationalOperator

        ' flxcol is reused below to write a newly created flux ID into the same field it was read
        ' from.
        flxcol = theFluxFeatureCursor.FindField(singletonSBAS.IDFld)
        strFluxid = theFluxFeature.Value(flxcol)
        theFlux = theAlternative.GetFlux(strFluxid)

        If theFlux Is Nothing Then
            flxname = theFluxFeatureCursor.FindField(singletonSBAS.NameFld)
            strFluxid = theAlternative.CreateFlux(theFluxFeature.Value(flxname), True)
            theFlux = theAlternative.GetFlux(strFluxid)
            theFluxFeature.Value(flxcol) = strFluxid
            theFluxFeature.Store()
        End If

        ' The arrow shape is read as a curve for its endpoints, and the cell shape as a relational
        ' operator for the Within tests.
        pCurve = theFluxFeature.Shape
        pRelationalOperator = theCellFeature.Shape

        ' New points are built from the endpoint coordinates and held in the module fields
        ' pSinkFlux and pSourceFlux.
        Dim flx1 As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.Point
        flx1.X = pCurve.FromPoint.X
        flx1.Y = pCurve.FromPoint.Y
        pSinkFlux = flx1
        Dim flx2 As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.Point
        flx2.X = pCurve.ToPoint.X
        flx2.Y = pCurve.ToPoint.Y
        pSourceFlux = flx2

        ' If the from-point lies inside the cell and the to-point outside, the flux becomes a sink
        ' of this cell; reversed, a source. When both ends are inside or both outside, no link is
        ' added.
        If pSinkFlux.Within(pRelationalOperator) And Not pSourceFlux.Within(pRelationalOperator) Then
            status = theCell.AddSinkFlux(theFlux)
        ElseIf pSourceFlux.Within(pRelationalOperator) And Not pSinkFlux.Within(pRelationalOperator) Then
            status = theCell.AddSourceFlux(theFlux)
        End If

        ' The Q value is written whether or not a link was added, so the arrow's attribute matches
        ' the model even when both endpoints lie on the same side.
        Dim netFlux As Double = theAlternative.GetFlux(strFluxid).Qvalue
        theFluxFeature.Value(theFluxFeatureCursor.FindField(singletonSBAS.QValFld)) = netFlux
        theFluxFeature.Store()

        Exit Sub

ErrHandler:
        WriteErrorMsg(Err.Number, Err.Description, "EditSinkSource")

    End Sub

    ''' <summary>
    ''' Edits the single arrow selected in the selected layer. It makes sure the alternative is
    ''' loaded and the model flux exists, and offers to link the arrow to a macro cell that one of
    ''' its ends touches. It then runs the flux dialog; on acceptance it stores the new Q value
    ''' inside an edit session and relinks the flux to every intersecting cell.
    ''' </summary>
    Public Sub EditFlux()

        On Error GoTo ErrHandler

        Dim strAnswer As String
        Dim QValue As Double
        Dim pContainerFeature As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pEditor As ESRI.ArcGIS.Editor.IEditor
        Dim pFeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim theAlternative As SBAS2001.Alternative
        Dim theCell As SBAS2001.Cell
        Dim theFlux As SBAS2001.Flux

        pFeatCur = Nothing

        pApp = singletonSBAS.App
        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap
        pLayer = pDoc.SelectedLayer
        strLayer = pLayer.Name
        pID.Value = "esriEditor.Editor"
        pEditor = pApp.FindExtensionByCLSID(pID)

        If pLayer Is Nothing Then
            MsgBox("Please select a Flux Arrow Layer in the TOC to Edit.", vbCritical, "Select Flux Layer")
            Exit Sub
        End If

        pFeatLayer = pLayer
        pFeatClass = pFeatLayer.FeatureClass

        pFeatSelection = pFeatLayer
        pSelectionSet = pFeatSelection.SelectionSet
        pSelectionSet.Search(Nothing, True, pFeatCur)
        pFeature = pFeatCur.NextFeature
        ' QValue first serves as a selection counter; it is given the flux's Q value only after an
        ' accepted edit.
        QValue = 0

        If pFeature Is Nothing Then
            MsgBox("Flux Layer Active, but No Flux Selected.  Please select a Flux and try again.", vbInformation, "SBAS-A")
            Exit Sub
        End If

        Do While Not pFeature Is Nothing
            QValue = QValue + 1
            pFeature = pFeatCur.NextFeature
        Loop

        If QValue > 1 Then
            MsgBox("More than one Flux feature has been selected.  Please select only 1 feature.", vbCritical, "Feature Selection")
            Call ClearSelection()
            Exit Sub
        End If

        pSelectionSet.Search(Nothing, False, pFeatCur)
        pFeature = pFeatCur.NextFeature
        Dim strFluxid As String = pFeature.Value(pFeatCur.FindField(singletonSBAS.IDFld))
        Dim strAltID As String = pFeature.Value(pFeatCur.FindField(singletonSBAS.AltIDFld))
        Dim strCellID As String

        theAlternative = singletonSBAS.SBAS.SetCurrentAlternative(strAltID)

        ' While the alternative is not loaded, FindSBASLayer_LoadAlt is called with the map and
        ' the lookup is retried until an alternative is returned.
        Do Until Not theAlternative Is Nothing
            Call FindSBASLayer_LoadAlt(pMap)
            theAlternative = singletonSBAS.SBAS.SetCurrentAlternative(strAltID)
        Loop

        theFlux = theAlternative.GetFlux(strFluxid)

        ' An arrow with no model flux gets a new flux named from its name field, and the new ID is
        ' stored back into the arrow.
        If theFlux Is Nothing Then
            strFluxid = theAlternative.CreateFlux(pFeature.Value(pFeatCur.FindField(singletonSBAS.NameFld)), True)
            theFlux = theAlternative.GetFlux(strFluxid)
            pFeature.Value(pFeatCur.FindField(singletonSBAS.IDFld)) = strFluxid
            pFeature.Store()
        End If

        'added to determine if the end node of a flux intersects a cell
        pContainerFeature = Check_FluxIntersectsMacro(pFeature)

        ' When Check_FluxIntersectsMacro returns a macro cell feature, the user may link the arrow
        ' to that macro cell through EditSinkSource. Declining leaves the flux for micro-level
        ' cells only.
        If Not pContainerFeature Is Nothing Then
            strAnswer = MsgBox("An endpoint of the selected Flux interects a Macro Budget Cell." & vbCrLf & _
                                "Do you want to add this Flux to the intersecting Macro Budget?" & vbCrLf & vbCrLf & _
                                "If you choose 'NO', this flux will only be active for micro level cells.", _
                                vbYesNo, "Macro Level Flux")
            ' MsgBox returns a MsgBoxResult, which is converted to text here and compared with the
            ' text of vbYes.
            If strAnswer = CStr(vbYes) Then
                strCellID = GetIDByFeature(pContainerFeature)
                theCell = theAlternative.GetCell(strCellID)
                Call EditSinkSource(pFeatCur, pFeature, pContainerFeature, theCell, theAlternative)
            End If
        End If

        Call singletonSBAS.SBAS.EditFluxProps(strFluxid, result)

        If result = 1 Then
            QValue = theAlternative.GetFlux(strFluxid).Qvalue
            pFeature.Value(pFeatCur.FindField(singletonSBAS.QValFld)) = QValue
            ' The store happens inside an edit session opened by StartEditing and saved by
            ' StopEditing(True). EditFluxLinks then rebuilds the flux's sink and source links for
            ' all intersecting cells.
            Call modAddGraphic2Shape.StartEditing(pDoc.SelectedLayer)
            pFeature.Store()
            pEditor.StopEditing(True)   'saves old value for entry in Layer Edits table later...need to save before store of new value
            Call EditFluxLinks(theAlternative, theFlux, pFeature)
        End If

        pFeatCur.Flush()
        pFeatCur = Nothing
        pFeature = Nothing
        pDoc.ActiveView.Refresh()
        Call AutoSaveAlternative(theAlternative.Id)

        Exit Sub

ErrHandler:
        If Err.Number = 13 Then  'type mismatch (occurs when user cancels Windmill edit)
        Else
            WriteErrorMsg(Err.Number, Err.Description, "EditFlux")
        End If

    End Sub

    ''' <summary>
    ''' Relinks one flux to the cells it touches. Each cell layer in the map, top-level or inside a
    ''' group, is passed to EditFluxLinksAttributes with the arrow feature. It overwrites the
    ''' module's pDoc, pMap and pLayer, then refreshes the view and clears the selection.
    ''' </summary>
    Public Sub EditFluxLinks(ByRef theAlternative As SBAS2001.Alternative, _
                                ByRef theFlux As SBAS2001.Flux, _
                                ByRef pFeature As ESRI.ArcGIS.Geodatabase.IFeature)

        On Error GoTo ErrHandler

        Dim i, j As Int16
        Dim pChildLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pCLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        Dim pGLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim strAltID As String = theAlternative.Id

        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap

        For i = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(i)
            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGLayer = pLayer
                pCLayer = pGLayer
                For j = 0 To pCLayer.Count - 1
                    pChildLayer = pCLayer.Layer(j)
                    If Check_IsCellLayer(i, True, j) Then
                        Call EditFluxLinksAttributes(pChildLayer, pFeature, theAlternative, theFlux)
                    End If
                Next
            Else
                If Check_IsCellLayer(i, False, 0) Then
                    Call EditFluxLinksAttributes(pLayer, pFeature, theAlternative, theFlux)
                End If
            End If
        Next

        pDoc.ActiveView.Refresh()
        Call ClearSelection()

        Exit Sub

ErrHandler:
        WriteErrorMsg(Err.Number, Err.Description, "EditFluxLinks")

    End Sub

    ''' <summary>
    ''' For one cell layer, searches for cells intersecting the arrow. For each cell of the same
    ''' alternative it finds or creates the model cell, stores its ID, adds the flux as sink or
    ''' source by the same endpoint rule as EditSinkSource, and stores the cell's residual. Unlike
    ''' EditSinkSource, it has no check for collapsed cells.
    ''' </summary>
    Public Sub EditFluxLinksAttributes(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer, _
                                        ByRef pFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                                        ByRef theAlternative As SBAS2001.Alternative, _
                                        ByRef theFlux As SBAS2001.Flux)

        On Error GoTo ErrHandler

        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim strAltID, foundAlt As String
        Dim strCellID As String
        Dim theCell As SBAS2001.Cell
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pGeometry As ESRI.ArcGIS.Geometry.IGeometry
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pSearchMethod As ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum
        Dim strWhere, currentAltID As String

        strAltID = theAlternative.Id

        pFeatureLayer = pLayer
        pGeometry = pFeature.Shape
        pFeatureClass = pFeatureLayer.FeatureClass
        pSearchMethod = esriSpatialRelEnum.esriSpatialRelIntersects
        strWhere = ""
        pFeatCursor = SpatialQuery(pFeatureClass, pGeometry, pSearchMethod, strWhere)
        pFeat = pFeatCursor.NextFeature
        ' currentAltID repeats strAltID, and each found cell's alternative-ID field is compared
        ' against it.
        currentAltID = theAlternative.Id

        Do While Not pFeat Is Nothing
            foundAlt = pFeat.Value(pFeatCursor.FindField(singletonSBAS.AltIDFld))
            If currentAltID = foundAlt Then
                strCellID = pFeat.Value(pFeatCursor.FindField(singletonSBAS.IDFld))
                theCell = theAlternative.GetCell(strCellID)
                If theCell Is Nothing Then
                    strCellID = theAlternative.CreateCell(pFeat.Value(pFeatCursor.FindField(singletonSBAS.NameFld)), True)
                    theCell = theAlternative.GetCell(strCellID)
                    theAlternative.GetCell(strCellID).AddPlacement()
                    theAlternative.GetCell(strCellID).AddRemoval()
                End If
                ' The ID is written and stored on every matching cell, including cells whose ID
                ' was already correct.
                pFeat.Value(pFeatCursor.FindField(singletonSBAS.IDFld)) = strCellID
                pFeat.Store()
                pCurve = pFeature.Shape
                pRelationalOperator = pFeat.Shape

                ' These are the module geometry fields, so any values left in them by
                ' EditSinkSource are overwritten here.
                pPoint = New ESRI.ArcGIS.Geometry.Point
                pPoint.X = pCurve.FromPoint.X
                pPoint.Y = pCurve.FromPoint.Y
                pSinkFlux = pPoint
                pTPoint = New ESRI.ArcGIS.Geometry.Point
                pTPoint.X = pCurve.ToPoint.X
                pTPoint.Y = pCurve.ToPoint.Y
                pSourceFlux = pTPoint

                If pSinkFlux.Within(pRelationalOperator) And Not pSourceFlux.Within(pRelationalOperator) Then
                    status = theCell.AddSinkFlux(theFlux)
                ElseIf pSourceFlux.Within(pRelationalOperator) And Not pSinkFlux.Within(pRelationalOperator) Then
                    status = theCell.AddSourceFlux(theFlux)
                End If

                Call StoreResidualbyCell(pFeat, pFeatCursor, strCellID, theAlternative)
            End If
            pFeat = pFeatCursor.NextFeature
        Loop

        Exit Sub

ErrHandler:
        WriteErrorMsg(Err.Number, Err.Description, "EditFluxLinksAttributes")

    End Sub

    ''' <summary>
    ''' Builds a spatial filter on the class's shape field with the given geometry, relation and
    ''' where clause. It returns a non-recycling cursor, so each feature is a separate object that
    ''' callers can edit and Store while they keep iterating.
    ''' </summary>
    Public Function SpatialQuery(ByRef pFeatureClassIN As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                    ByRef searchGeometry As ESRI.ArcGIS.Geometry.IGeometry, _
                                    ByRef spatialRelation As ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum, _
                                    Optional ByRef whereClause As String = "") As ESRI.ArcGIS.Geodatabase.IFeatureCursor

        Dim pSpatialFilter As ESRI.ArcGIS.Geodatabase.ISpatialFilter
        Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter

        pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter
        With pSpatialFilter
            .Geometry = searchGeometry
            .GeometryField = pFeatureClassIN.ShapeFieldName
            .SpatialRel = spatialRelation
            .WhereClause = whereClause
        End With

        pQueryFilter = pSpatialFilter
        Return pFeatureClassIN.Search(pQueryFilter, False)

    End Function

End Module
