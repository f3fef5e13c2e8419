' Keeps the attribute tables of SBAS feature layers in ArcMap in step with the SBAS model held by
' the singleton form. New features get a name built from the layer name and a model ID created in
' the current Alternative. Placeholder rows are stamped with an alternative or flux ID and name,
' rows of an alternative get the saved SBAS file path, and flux features that intersect a cell
' receive the flux's Q value. Each routine takes the focus map from the document
' (EditFluxAttribute finds ArcMap through the running object table instead), picks its target
' layers, opens a non-recycling cursor with a query filter, writes each row and calls Store. The
' module-level ArcObjects fields are shared scratch state that each call overwrites, and errors
' jump to a local handler that passes most codes to ErrorHandling.WriteErrorMsg.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcCatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorUI
Imports stdole
Imports SBAS2001

Module modAttTable

    ''' <summary>
    ''' One shared instance supplies the document, the application, the field names (AltIDFld,
    ''' IDFld, NameFld, AltNameFld, QValFld, SBASFld) and the SBAS model that the routines read.
    ''' </summary>
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()
    ''' <summary>
    ''' These fields are reused by several routines, so a value such as pLayer or pFeatureCur left
    ''' by one call is still present when the next call starts.
    ''' </summary>
    Private pAppROT As AppROT
    Private pApp As IApplication
    Private pDoc As IMxDocument
    Private pMap As IMap
    Private pLayer As ILayer
    Private pFeatLayer As IFeatureLayer
    Private pFeatClass As IFeatureClass
    Private pFeatSelection As IFeatureSelection
    Private pFeature As IFeature
    Private pFeatureCur As IFeatureCursor
    Private pSelectionSet As ISelectionSet
    Private pTable As ITable
    Private pQFilter As IQueryFilter
    Private pRow As IRow
    Private pCursor As ICursor
    Private pCalc As ICalculator
    Private pGeoDef As IGeometryDef
    Private pDomain As IDomain
    Private i As Short
    Private pFields As IFields
    Private pField As IField

    ''' <summary>
    ''' Writes each flux's Q value into the QValFld of the flux features that intersect
    ''' pCellFeature, in the first flux layer whose first feature carries strAltID in its
    ''' alternative ID field.
    ''' </summary>
    Public Sub UpdateFluxAttribute(ByRef pCellLayer As IFeatureLayer, ByRef strAltID As String, _
                                   ByRef pCellFeature As IFeature)
        On Error GoTo LocalError

        Dim pAltLayer As IFeatureLayer
        Dim pFeatures As IFeature
        Dim pFeatCur As IFeatureCursor
        Dim pFeat As IFeature
        Dim pFeatSelection As IFeatureSelection
        Dim pflxFeatLayer As IFeatureLayer
        Dim pCellFeatSelection As IFeatureSelection
        Dim strCellFId As String
        Dim pSelCount As ISelectionSet
        Dim pAltSelectionSet As ISelectionSet
        Dim pCellSelectionSet As ISelectionSet
        Dim pCellSpFilter As ISpatialFilter
        Dim pFlxSpFilter As ISpatialFilter
        Dim pCellFeatCur As IFeatureCursor
        Dim pCellFeature2 As IFeature
        Dim pGeo As IGeometry
        Dim lngFlxCnt As Int32

        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap

        Dim fldIdxAlt, fldIdxFlx, fldIdxTotFlx, k, n, x As Short
        Dim bolFlxLayerFound As Boolean
        Dim bolAltFound As Boolean
        Dim layerCollection As ICompositeLayer
        Dim pFeat2 As IFeature
        Dim pFeatCur2 As IFeatureCursor
        Dim pGeo2 As IGeometry
        Dim layer As ILayer
        Dim pGroupLayer As IGroupLayer
        Dim y As Short
        Dim strAltIDFound As String = String.Empty
        bolFlxLayerFound = False
        lngFlxCnt = 0

        Dim strFluxID As String
        Dim pAlt As Alternative
        Dim pFlux As Flux
        Dim dblQval As Double
        Dim lngLayerIdx As Integer


        ' Top-level layers are scanned in TOC order; pLayer is cleared on each pass so a layer
        ' that is not a flux layer leaves nothing to process.
        For lngLayerIdx = 0 To pMap.LayerCount - 1

            ' The scan ends after the first flux layer whose first feature carries strAltID.
            If bolFlxLayerFound = True Then Exit For
            pLayer = Nothing

            If TypeOf pMap.Layer(lngLayerIdx) Is IGroupLayer Then
                pGroupLayer = CType(pMap.Layer(lngLayerIdx), IGroupLayer)
                layerCollection = CType(pGroupLayer, ICompositeLayer)
                ' Within a group, pLayer ends as the last child that Check_IsFluxLayer accepts, so
                ' only one flux layer per group is examined.
                For k = 0 To layerCollection.Count - 1
                    layer = layerCollection.Layer(k)
                    If Check_IsFluxLayer(lngLayerIdx, True, k) Then
                        pLayer = layer
                    End If
                Next

            Else

                If Check_IsFluxLayer(lngLayerIdx, False, 0) Then
                    pLayer = pMap.Layer(lngLayerIdx)
                End If

            End If

            If Not pLayer Is Nothing Then

                pFeatLayer = pLayer
                pFeatClass = pFeatLayer.FeatureClass
                ' Only the first feature is read, and its alternative ID stands for the whole
                ' layer.
                pFeatureCur = pFeatClass.Search(Nothing, False)
                pFeature = pFeatureCur.NextFeature()
                'Get the Alternative ID for the "flux" layer.

                fldIdxAlt = CShort(pFeatureCur.FindField(singletonSBAS.AltIDFld))
                ' FindField gives -1 for a missing field; an index below 1 or an empty table skips
                ' the layer without counting it.
                If pFeature Is Nothing Or fldIdxAlt < 1 Then 'make sure layer has records
                    Continue For
                End If

                strAltIDFound = pFeature(fldIdxAlt)
                If strAltIDFound = strAltID Then
                    pGeo = pCellFeature.Shape
                    ' The cell's shape drives a spatial query for flux features in the same
                    ' feature class whose shapes intersect it.
                    pFeatCur2 = SpatialQuery(pFeatLayer.FeatureClass, pGeo, esriSpatialRelEnum.esriSpatialRelIntersects, "")
                    pFeat2 = pFeatCur2.NextFeature
                    While Not pFeat2 Is Nothing

                        ' Each intersecting feature's flux ID is looked up in the Alternative
                        ' named by strAltID; features with no matching Flux are left unchanged.
                        fldIdxFlx = CShort(pFeatCur2.FindField(singletonSBAS.IDFld))
                        strFluxID = pFeat2.Value(fldIdxFlx)
                        pAlt = singletonSBAS.SBAS.GetAlternative(strAltID)
                        pFlux = pAlt.GetFlux(strFluxID)

                        If Not pFlux Is Nothing Then

                            fldIdxTotFlx = CShort(pFeatCur2.FindField(singletonSBAS.QValFld))
                            dblQval = pFlux.Qvalue
                            If Not dblQval = "" Then
                                ' Store writes the value back, so a Flux with Qvalue 12.5 puts
                                ' 12.5 in the QValFld of every intersecting feature that maps to
                                ' it.
                                pFeat2.Value(fldIdxTotFlx) = dblQval
                                pFeat2.Store()
                            End If

                        End If

                        pFeat2 = pFeatCur2.NextFeature

                    End While

                    bolFlxLayerFound = True
                End If

                ' Counted for every flux layer that had a first feature and an alternative ID
                ' field, whether or not its ID matched.
                lngFlxCnt += 1

            End If
        Next

        ' Flush acts on the cursor of the last flux layer searched; with no counted layer the
        ' method returns before reaching it.
        If lngFlxCnt < 1 Then Exit Sub

        pFeatureCur.Flush()
        pFeatureCur = Nothing

        Exit Sub

' Code 0 ends quietly, while code 13 and the other listed code resume at the next statement, so a
' failing conversion inside the loop does not stop it.
LocalError:
        If Err.Number = 0 Then
            Exit Sub
        End If

        If Err.Number = 13 Then
            Resume Next
        End If

        If Err.Number = -214746259 Then
            Resume Next
        End If

        If Err.Number <> 91 Then   'query didn't select a feature layer - no need to report...
            ErrorHandling.WriteErrorMsg(CStr(Err.Number), Err.Description, "UpdateFluxAttribute")
        End If

    End Sub

    ''' <summary>
    ''' Stamps every row of pLayer whose alternative ID is the literal new with strAltID and
    ''' strAltName, inside an edit session opened by modAddGraphic2Shape.StartEditing and closed by
    ''' StopEditing.
    ''' </summary>
    Public Sub EditAltAttribute(ByRef strAltID As String, ByRef strAltName As String, _
                                ByRef pLayer As ILayer)

        On Error GoTo LocalError

        singletonSBAS.InitDefaultFeatureClassAttributes()

        pDoc = singletonSBAS.App.Document
        pMap = pDoc.FocusMap

        pFeatLayer = pLayer
        pFeatClass = pFeatLayer.FeatureClass
        pTable = pFeatClass

        Call modAddGraphic2Shape.StartEditing(pLayer)

        Dim fldidxAltID, fldidxAltName As Short
        Dim pQFilter As IQueryFilter

        pQFilter = New QueryFilter
        ' Only placeholder rows are selected; with AltIDFld set to ALT_ID the clause reads
        ' ALT_ID='new'.
        pQFilter.WhereClause = singletonSBAS.AltIDFld & "='" & "new" & "'"
        pCursor = pTable.Search(pQFilter, False)
        pRow = pCursor.NextRow()
        fldidxAltID = pTable.FindField(singletonSBAS.AltIDFld)
        fldidxAltName = pTable.FindField(singletonSBAS.AltNameFld)
        While Not pRow Is Nothing
            pRow.Value(fldidxAltID) = strAltID
            pRow.Value(fldidxAltName) = strAltName
            pRow.Store()
            pRow = pCursor.NextRow()
        End While
        pCursor.Flush()
        pCursor = Nothing
        Call modAddGraphic2Shape.StopEditing()

        Exit Sub

LocalError:
        ' This one error code marks the operation as failed through singletonSBAS.Status instead
        ' of being logged; every other code goes to the error log.
        If Err.Number = -2147467259 Then
            singletonSBAS.Status = False
        Else
            ErrorHandling.WriteErrorMsg(CStr(Err.Number), Err.Description, "EditAltAttribute")
        End If

    End Sub

    ''' <summary>
    ''' Gives every row of the first layer in the focus map whose ID field holds a single space the
    ''' flux ID and name passed in.
    ''' </summary>
    Public Sub EditFluxAttribute(ByRef strFluxID As String, ByRef strFluxName As String)

        On Error GoTo LocalError

        Dim fldidxFluxID, fldidxFluxName, intApp As Short
        ' The ArcMap application comes from the running object table, and the first entry that is
        ' an IMxApplication is used.
        pAppROT = New AppROT
        For intApp = 0 To pAppROT.Count - 1

            If TypeOf pAppROT.Item(intApp) Is IMxApplication Then
                pApp = pAppROT.Item(intApp)

                Exit For

            End If

        Next

        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        ' The first layer in the TOC is the one edited, so the map's layer order decides which
        ' table changes.
        pLayer = pMap.Layer(0)
        pFeatLayer = pLayer
        pFeatClass = pFeatLayer.FeatureClass
        pTable = pFeatClass
        pQFilter = New QueryFilter
        ' The clause matches an ID of exactly one space, so with IDFld set to FLUX_ID it reads
        ' FLUX_ID= ' '.
        pQFilter.WhereClause = singletonSBAS.IDFld & "= ' '"

        pCursor = pTable.Search(pQFilter, False)
        pRow = pCursor.NextRow()

        fldidxFluxID = pTable.FindField(singletonSBAS.IDFld)
        fldidxFluxName = pTable.FindField(singletonSBAS.NameFld)

        While Not pRow Is Nothing
            pRow.Value(fldidxFluxID) = strFluxID
            pRow.Value(fldidxFluxName) = strFluxName
            pRow.Store()
            pRow = pCursor.NextRow
        End While

        pCursor.Flush()
        pCursor = Nothing

        Exit Sub

LocalError:
        ErrorHandling.WriteErrorMsg(CStr(Err.Number), Err.Description, "EditFluxAttribtue")
    End Sub


    ''' <summary>
    ''' Registers newly drawn features: each row with an empty ID gets a name from the layer name
    ''' and FID, a new flux or cell in the Alternative strAltID, and that ID plus the alternative's
    ''' ID and label.
    ''' </summary>
    Public Sub CreateFeatureAttributes(ByRef strAltID As String, ByRef strType As String, _
                                       ByVal UseBudget As Boolean, Optional ByVal LayerName As String = "")

        On Error GoTo LocalError

        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap
        Dim pGroupLayer As IGroupLayer

        Dim j, k, i As Short
        Dim strFeatName As String = String.Empty
        Dim bolNamePrompt As Boolean
        Dim strInitials As String = String.Empty
        Dim layerCollection As ICompositeLayer
        Dim pFeat As IFeature
        Dim pFeatCur As IFeatureCursor
        Dim pFeatLayer As IFeatureLayer
        Dim pAnnoProps As IAnnotateLayerProperties
        Dim pAnnoLayerProps As IAnnotateLayerPropertiesCollection
        Dim pGeoFeatureLayer As IGeoFeatureLayer
        Dim Cnt As Short
        Dim strCNT As String = String.Empty
        Dim j1 As Short
        Dim k1 As Short
        Dim pRow As IRow
        Dim pCursor As ICursor
        Dim layer As ILayer
        Dim pTable As ITable
        Dim strID, strNameID As String
        Dim strLayerID As Object
        Dim j2 As Object
        Dim p1 As Object
        Dim p2 As Object
        Dim strArrayLayer() As String
        Dim pAlt As Alternative
        Dim i1 As Integer
        Dim y As Short

        ' With UseBudget the layer is found by LayerName among top-level layers and one level of
        ' group children, with the last match winning; otherwise the first layer in the TOC is
        ' used.
        If UseBudget = True Then
            Dim strGrpLyrName As String = LayerName
            For i1 = 0 To pMap.LayerCount - 1
                If TypeOf pMap.Layer(i1) Is IGroupLayer Then
                    pGroupLayer = pMap.Layer(i1)
                    layerCollection = pGroupLayer
                    For y = 0 To layerCollection.Count - 1
                        layer = layerCollection.Layer(y)
                        If layer.Name = strGrpLyrName Then
                            pLayer = layer
                        End If
                    Next
                Else
                    If pMap.Layer(i1).Name = strGrpLyrName Then
                        pLayer = pMap.Layer(i1)
                    End If
                End If
            Next
        Else
            pLayer = pMap.Layer(0)
        End If

        strID = String.Empty
        Dim pFeatLayer1 As IFeatureLayer
        Dim pDataset As IDataset

        pGeoFeatureLayer = Nothing
        pAnnoProps = Nothing

        If Not pLayer Is Nothing Then
            ' The layer name up to the first "(" becomes the name prefix, so "Cells (Alt 1)" gives
            ' "Cells".
            strArrayLayer = Split(pLayer.Name, "(")
            strLayerID = Trim(strArrayLayer(0))
            pFeatLayer1 = pLayer
            pDataset = pFeatLayer1
            pTable = pDataset
            pQFilter = New QueryFilter
            ' Rows with an empty ID field are the ones still to be registered; if none is found,
            ' the message below is shown and the method exits.
            pQFilter.WhereClause = singletonSBAS.IDFld & " = ''"
            pFeatClass = pFeatLayer1.FeatureClass
            pCursor = pTable.Search(pQFilter, False)
            pRow = pCursor.NextRow

            If pRow Is Nothing Then
                MsgBox("There has been an error in locating the newly added features." & vbNewLine & _
                       "The ID for the feature has not been written to the attribute table." & _
                       vbNewLine & vbNewLine & "Please try again.", vbCritical, "ID Entry Error")
                Exit Sub
            End If

            While Not pRow Is Nothing

                ' Names use FID plus one, so the row with FID 4 in layer Cells becomes Cells_5;
                ' the name is stored before any model object exists.
                Cnt = pRow.Value(pCursor.FindField("FID")) + 1
                strNameID = strLayerID & "_" & Cnt
                pRow.Value(pCursor.FindField(singletonSBAS.NameFld)) = strNameID
                pRow.Store()
                ' When SetCurrentAlternative returns Nothing, FindSBASLayer_LoadAlt is called on
                ' the map and the lookup is retried once before giving up.
                pAlt = singletonSBAS.SBAS.SetCurrentAlternative(strAltID)
                If pAlt Is Nothing Then
                    FindSBASLayer_LoadAlt(pMap)
                    pAlt = singletonSBAS.SBAS.SetCurrentAlternative(strAltID)
                End If

                If pAlt Is Nothing Then
                    MsgBox("Error loading Alternative.", vbCritical, "Alternative Error")
                    Exit Sub
                End If

                ' Only rows whose ID value is exactly one character long get a new model object
                ' and have its ID written.
                If Len(pRow.Value(pCursor.FindField(singletonSBAS.IDFld))) = 1 Then

                    ' A flux type creates a Flux, cell creates a cell and adds a placement and a
                    ' removal to it, and macro_cell creates a cell with neither; any other strType
                    ' writes the strID left from the previous row, which is empty at first.
                    If strType = "flux" Then
                        strID = pAlt.CreateFlux(strNameID, True)
                    ElseIf strType = "cell" Then
                        strID = pAlt.CreateCell(strNameID, True)
                        pAlt.GetCell(strID).AddPlacement()
                        pAlt.GetCell(strID).AddRemoval()
                    ElseIf strType = "macro_cell" Then
                        strID = pAlt.CreateCell(strNameID, True)
                    End If

                    pRow.Value(pCursor.FindField(singletonSBAS.IDFld)) = strID
                    pRow.Value(pCursor.FindField(singletonSBAS.AltIDFld)) = pAlt.Id
                    pRow.Value(pCursor.FindField(singletonSBAS.AltNameFld)) = pAlt.Label
                    pRow.Store()

                End If

                pRow = pCursor.NextRow()

            End While

            pCursor.Flush()
            pRow = Nothing

            ' Flux layers are passed to ArrowAtEnd only after all their rows have been written.
            If strType = "flux" Then

                ArrowAtEnd(pFeatLayer1)
            End If

            ' The first annotation class is fetched and labels are switched on, then the active
            ' view is refreshed so the new names appear.
            pGeoFeatureLayer = pLayer
            pAnnoLayerProps = pGeoFeatureLayer.AnnotationProperties
            pAnnoLayerProps.QueryItem(0, pAnnoProps, Nothing, Nothing)


        End If

        pGeoFeatureLayer.DisplayAnnotation = True
        pDoc.ActiveView.Refresh()

        Exit Sub
LocalError:
        ErrorHandling.WriteErrorMsg(CStr(Err.Number), Err.Description, "CreateFeatureAttributes")
    End Sub
    ''' <summary>
    ''' Writes SBASFile into the SBASFld of every row whose ALT_ID equals AltID, in each top-level
    ''' layer and group child that Check_IsSBASLayer accepts, then records the file as the save path
    ''' if none is set.
    ''' </summary>
    Public Sub EditSBASFileAttribute(ByRef AltID As String, ByRef SBASFile As String)

        On Error GoTo LocalError

        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap
        Dim i, fldidx As Short

        If pMap.LayerCount = 0 Then
            MsgBox("Sorry, cannot save Alternative.  No Layers are available in the TOC.", vbCritical, "Missing SBAS Layers")
            Exit Sub
        End If

        Dim pCalculator As ICalculator
        pCalculator = New Calculator
        Dim bolSBASLayer As Boolean
        Dim layerCollection As ICompositeLayer
        Dim pGroupLayer As IGroupLayer
        Dim layer As ILayer
        Dim strClause As String
        Dim lngLayerIdx As Integer
        bolSBASLayer = True

        For lngLayerIdx = 0 To pMap.LayerCount - 1

            pLayer = pMap.Layer(lngLayerIdx)
            pFeatLayer = Nothing

            If TypeOf pLayer Is IGroupLayer And bolSBASLayer Then

                pGroupLayer = pLayer
                layerCollection = pGroupLayer

                For i = 0 To layerCollection.Count - 1

                    layer = layerCollection.Layer(i)

                    If Check_IsSBASLayer(lngLayerIdx, True, i) Then
                        pLayer = layer
                        pFeatLayer = pLayer
                    End If

                    If Not pFeatLayer Is Nothing Then

                        pFeatClass = pFeatLayer.FeatureClass
                        pTable = pFeatClass

                        pQFilter = New QueryFilter

                        strClause = "ALT_ID="
                        ' Single quotes are doubled for the SQL literal, so an AltID of A'1 gives
                        ' ALT_ID='A''1'; the field name ALT_ID is written literally here rather
                        ' than taken from AltIDFld.
                        strClause = strClause & "'" & Replace(AltID, "'", "''") & "'"
                        pQFilter.WhereClause = strClause

                        pCursor = pTable.Search(pQFilter, False)
                        pRow = pCursor.NextRow()

                        While Not pRow Is Nothing

                            ' Loop and set the field values
                            fldidx = pTable.FindField(singletonSBAS.SBASFld)

                            ' The inner loop runs the cursor to its end, storing SBASFile in each
                            ' matching row.
                            While Not pRow Is Nothing
                                pRow.Value(fldidx) = SBASFile
                                pRow.Store()
                                pRow = pCursor.NextRow
                            End While

                            pRow = pCursor.NextRow()

                        End While

                    End If
                Next
            ElseIf bolSBASLayer = True Then

                If Check_IsSBASLayer(lngLayerIdx, False, 0) Then
                    pFeatLayer = pLayer
                End If

            End If

            ' A top-level layer accepted by Check_IsSBASLayer, or the last group child that set
            ' pFeatLayer, is updated here.
            If Not pFeatLayer Is Nothing Then

                pFeatClass = pFeatLayer.FeatureClass
                pTable = pFeatClass

                pQFilter = New QueryFilter

                strClause = "ALT_ID="
                strClause = strClause & "'" & Replace(AltID, "'", "''") & "'"
                pQFilter.WhereClause = strClause

                pCursor = pTable.Search(pQFilter, False)
                pRow = pCursor.NextRow()

                While Not pRow Is Nothing

                    ' Loop and set the field values
                    fldidx = pTable.FindField(singletonSBAS.SBASFld)

                    While Not pRow Is Nothing
                        pRow.Value(fldidx) = SBASFile
                        pRow.Store()
                        pRow = pCursor.NextRow
                    End While

                    pRow = pCursor.NextRow()

                End While

            End If

        Next

        ' Only the cursor of the last searched layer is flushed.
        pCursor.Flush()
        pCursor = Nothing

        ' The save path is filled only when it is empty, so a path chosen earlier is kept.
        If singletonSBAS.SaveAltPathFileName = "" Then
            singletonSBAS.SaveAltPathFileName = SBASFile
        End If

        Exit Sub
LocalError:
        ' Error 13 resumes at the next statement, so one failing row or layer does not end the
        ' update.
        If Err.Number = 13 Then
            Resume Next
        End If
        ErrorHandling.WriteErrorMsg(CStr(Err.Number), Err.Description, "EditSBASFileAttribute")
    End Sub

    ''' <summary>
    ''' Returns the index of strFieldName in the cursor's fields, or -1 when the field is missing;
    ''' on an error it logs and returns 0, the Short default, which is also a valid field index.
    ''' </summary>
    Public Function GetFieldID(ByRef strFieldName As String, ByRef pFeatCur As IFeatureCursor) _
        As Short

        On Error GoTo LocalError

        GetFieldID = pFeatCur.FindField(strFieldName)

        Exit Function

LocalError:
        ErrorHandling.WriteErrorMsg(CStr(Err.Number), Err.Description, "GetFieldID")
    End Function

End Module
