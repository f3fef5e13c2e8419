' Reads SBAS alternative and cell data from ArcMap feature layers, and writes cell labels and
' residuals from an SBAS2001 alternative back into their attribute tables. Most routines find
' layers by walking the focus map's top-level layers and the children of group layers. They filter
' those layers with Check_IsCellLayer or Check_IsSBASLayer and query fields whose names come from
' the singleton form. Layer, cursor and document references are module-level fields shared across
' routines, so a routine that calls another (StoreResidual calling GetLayerbySBASID) gets these
' references back replaced. Errors jump to a local handler that usually logs through
' WriteErrorMsg; unless a result was already set, a failing function returns Nothing or 0.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Module modSBASGetValues
    ''' <summary>
    ''' One alternative's ID, name and SBAS file value, copied from the first matching row of a
    ''' layer by SBASFileFromLayer.
    ''' </summary>
    Structure SBASRecord
        Public ID As String
        Public AltName As String
        Public SBASFile As String
    End Structure
    ''' <summary>
    ''' SBASFileFromLayer resizes this array with ReDim strSBASArray(1), which gives indices 0 and
    ''' 1, and fills only index 0.
    ''' </summary>
    Public strSBASArray() As SBASRecord
    ''' <summary>
    ''' Shared scratch references that many routines reassign. A value left here by one routine can
    ''' be picked up by a later one that never set it, such as pApp in GetLayerID or pCursor at a
    ''' Flush.
    ''' </summary>
    Dim pAppROT As AppROT
    Dim pApp As IApplication
    Dim pDoc As IMxDocument
    Dim pMap As IMap
    Dim pLayer As ILayer
    Dim pFeatLayer As IFeatureLayer
    Dim pFeatClass As IFeatureClass
    Dim pFeatSelection As IFeatureSelection
    Dim pSelectionSet As ISelectionSet
    Dim pTable As ITable
    Dim pQFilter As IQueryFilter
    Dim pRow As IRow
    Dim pFeature As IFeature
    Dim pFeatureCur As IFeatureCursor
    Dim pCursor As ICursor
    Dim p As Short
    Dim pSBASLayer As Boolean
    Dim pSFilt As ISpatialFilter
    ''' <summary>
    ''' Fetched once when the module is first used. It supplies the document, the application, the
    ''' SBAS object, and every field name used in the queries below.
    ''' </summary>
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton

    ''' <summary>
    ''' Get Cell ID
    ''' </summary>
    ''' <param name="pFeature">IFeature Object</param>
    ''' <returns>Cell ID of the feature</returns>
    ''' <remarks></remarks>
    Public Function GetIDByFeature(ByRef pFeature As IFeature) As String
        On Error GoTo L0

        Dim iCellIDField As Short
        ' FindField returns -1 for a missing field, so the Value read below raises an error, which
        ' is logged, and the function returns Nothing.
        iCellIDField = pFeature.Fields.FindField(singletonSBAS.IDFld)

        GetIDByFeature = pFeature.Value(iCellIDField)

        Exit Function
L0:
        WriteErrorMsg(CStr(Err.Number), Err.Description, "GetIDByFeature")
    End Function

    ''' <summary>
    ''' Set the Current Alternative in the SBAS Document
    ''' </summary>
    ''' <param name="AltID">Alternative ID</param>
    ''' <returns>Current Alternative in the SBAS Document</returns>
    ''' <remarks></remarks>
    Public Function GetCurrentAlternativeID(ByRef AltID As String) As String
        Dim SBASALT As SBAS2001.Alternative
        ' Calling this switches the SBAS document's current alternative as a side effect, and the
        ' ID is then read back from the returned alternative.
        SBASALT = singletonSBAS.SBAS.SetCurrentAlternative(AltID)
        GetCurrentAlternativeID = SBASALT.Id

    End Function
    ''' <summary>
    ''' Get All Alternatives
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetAllAlternatives()
        Dim iNumAlts As Short = singletonSBAS.SBAS.GetNumberAlternatives()
        Dim sIDFld As String
        Dim sAltName As String
        Dim sAltID As String
        Dim iTotal As Short = 0

    End Sub

    ''' <summary>
    ''' Each candidate layer is judged only by the first row of its feature class. A layer counts
    ''' when that row's alternative ID equals strAltID, and its cell ID is then checked against
    ''' theAlternative.
    ''' </summary>
    Public Function GetParentCellID(ByRef strAltID As String, ByRef strChildCellID As String, ByRef bolRemove As Boolean, ByRef theAlternative As SBAS2001.Alternative) As String
        On Error GoTo L0
        Dim i As Short
        Dim irowindex As Integer
        Dim pChildLayer As Object
        Dim strCellID As String = String.Empty

        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap
        Dim sAltID As String
        For j As Short = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(j)
            pFeatLayer = Nothing
            ' Exit For leaves the whole layer walk, so no layer below the first raster layer is
            ' examined.
            If TypeOf pLayer Is IRasterLayer Then Exit For
            If TypeOf pLayer Is IGroupLayer Then
                Dim iCompositeLayer As IGroupLayer = CType(pLayer, IGroupLayer)
                Dim iSecCompositeLayer As ICompositeLayer = CType(iCompositeLayer, ICompositeLayer)
                Dim pILayer As ILayer
                For l As Short = 0 To iSecCompositeLayer.Count - 1
                    pILayer = iSecCompositeLayer.Layer(l)
                    If Check_IsCellLayer(j, True, l) Then

                        ' A child accepted here is kept only in pChildLayer, and pFeatLayer stays
                        ' Nothing for a group layer, so the query below runs only for ungrouped
                        ' layers.
                        pChildLayer = pILayer
                    End If
                Next
            Else
                If Check_IsCellLayer(j, False, 0) Then pFeatLayer = pLayer

            End If
            If Not pFeatLayer Is Nothing Then
                pFeatClass = pFeatLayer.FeatureClass
                pFeatureCur = pFeatClass.Search(Nothing, False)
                pCursor = pFeatClass.Search(Nothing, False)

                pFeature = pFeatureCur.NextFeature
                pRow = pCursor.NextRow
                ' Field positions come from the cursor, which shares the feature class's field
                ' layout.
                irowindex = pCursor.FindField(singletonSBAS.AltIDFld)
                sAltID = pRow.Value(irowindex)
                If sAltID = strAltID Then
                    Dim iIDField As Short = pCursor.FindField(singletonSBAS.IDFld)
                    strCellID = pRow.Value(iIDField)
                    Dim cell As SBAS2001.Cell = theAlternative.GetCell(strCellID)
                    ' With bolRemove set, the first matching parent cell removes its layer and
                    ' returns at once. Otherwise the walk goes on and a later matching layer
                    ' replaces strCellID.
                    If cell.IsParentCell Then
                        GetParentCellID = strCellID
                        If bolRemove = True Then

                            RemoveSelectedLayer(pFeatLayer)
                            Return strCellID
                        End If
                    End If

                End If

            End If
        Next
        ' If no feature layer was queried, pCursor is Nothing or left over from another routine. A
        ' Nothing cursor raises error 91 here, which is logged.
        pCursor.Flush()
        pFeatureCur.Flush()
        pCursor = Nothing
        pFeatureCur = Nothing


        ' The result is the cell ID of the last layer whose alternative matched, whether or not
        ' that cell is a parent. For example, a single matching layer with a non-parent cell "C1"
        ' returns "C1".
        Return strCellID

L0:
        ' If the error comes after a parent cell was found, the function still returns that ID;
        ' otherwise it returns Nothing.
        WriteErrorMsg(CStr(Err.Number), Err.Description, "GetParentCellID")
    End Function

    ''' <summary>
    ''' Obtains a field value from the first feature of a layer
    ''' </summary>
    ''' <param name="pLayer">Current selected layer</param>
    ''' <param name="strFieldName">Required field to find from pLayer's feature class attributes</param>
    ''' <returns>The value of the field requested</returns>
    ''' <remarks></remarks>
    Public Function GetLayerID(ByRef pLayer As ILayer, ByRef strFieldName As String) As String
        On Error GoTo L0
        Dim iFieldLoc As Integer
        Dim i As Short
        Dim strFieldValue As String = String.Empty
        ' The running-object table lists the ArcGIS applications that are open, and the loop takes
        ' the first one that is ArcMap. If none is found, pApp keeps any earlier value or is
        ' Nothing, which raises an error that is logged.
        pAppROT = New AppROT

        For i = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(i) Is IMxApplication Then
                pApp = pAppROT.Item(i)

                Exit For
            End If
        Next
        pDoc = pApp.Document
        pMap = pDoc.FocusMap
        ' A layer that is not a feature layer makes this cast fail. The error is logged and the
        ' function returns Nothing.
        pFeatLayer = CType(pLayer, IFeatureLayer)
        pFeatClass = pFeatLayer.FeatureClass
        ' The whole feature class is searched, not the selection, so the value comes from the
        ' first row in cursor order.
        pCursor = pFeatClass.Search(Nothing, False)
        pRow = pCursor.NextRow

        ' An empty feature class shows the message and returns an empty string.
        If pRow Is Nothing Then
            MsgBox("Please select a cell, and try again", MsgBoxStyle.Information)
            Return strFieldValue
        End If

        iFieldLoc = pCursor.FindField(strFieldName)
        strFieldValue = pRow.Value(iFieldLoc)
        Return strFieldValue

L0:
        WriteErrorMsg(CStr(Err.Number), Err.Description, "GetLayerID")
    End Function
    ''' <summary>
    ''' Stores the Residual values in the cell features
    ''' </summary>
    ''' <param name="theAlternative">Current SBAS Alternative</param>
    ''' <param name="strCellID">Optional parameter: Current CellID</param>
    ''' <remarks></remarks>
    Public Sub StoreResidual(ByRef theAlternative As SBAS2001.Alternative, Optional ByRef strCellID As String = "")
        On Error GoTo L0
        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap

        ' With no cell ID, the layer selected in the table of contents is used; otherwise, the
        ' layer whose rows hold that cell ID.
        If String.IsNullOrEmpty(strCellID) Then
            pLayer = pDoc.SelectedLayer
        Else
            pLayer = GetLayerbySBASID(strCellID)
        End If
        If pLayer Is Nothing Then
            MsgBox("Please select a Sediment Budget Layer", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim strLayerName As String = pLayer.Name
        Dim i As Short
        Dim strAltID As String
        Dim iLayerID As Short
        Dim iILayer As ILayer
        pFeatLayer = pLayer
        pFeatSelection = pFeatLayer
        pSelectionSet = pFeatSelection.SelectionSet
        ' The alternative ID comes from the first selected feature, so the layer must have a
        ' selection for the routine to go further.
        pSelectionSet.Search(Nothing, False, pCursor)

        pRow = pCursor.NextRow
        Dim iAltIndex As Short = pCursor.FindField(singletonSBAS.AltIDFld)
        strAltID = pRow.Value(iAltIndex)
        pFeatClass = pFeatLayer.FeatureClass
        Dim pFCurCells As IFeatureCursor
        pFCurCells = pFeatClass.Search(Nothing, False)
        Dim pCellFeature As IFeature
        pCellFeature = pFCurCells.NextFeature
        Dim cwherestring As String
        Dim sStoreCellID As String
        Dim dblResidual As Double
        Dim iCellIndexID As Short
        ' The first feature of the whole class decides the path. For polylines, residuals are
        ' written to every selected feature of each cell layer carrying this alternative; for any
        ' other geometry, only the first selected row is updated.
        If pCellFeature.Shape.GeometryType = esriGeometryType.esriGeometryPolyline Then
            For l As Short = 0 To pMap.LayerCount - 1
                pLayer = pMap.Layer(l)
                pFeatLayer = Nothing
                If TypeOf pLayer Is IGroupLayer Then

                    Dim iCompositeLayer As IGroupLayer = CType(pLayer, IGroupLayer)
                    Dim iSecCompositeLayer As ICompositeLayer = CType(iCompositeLayer, ICompositeLayer)
                    For m As Short = 0 To iSecCompositeLayer.Count - 1
                        iILayer = iSecCompositeLayer.Layer(m)
                        If Check_IsCellLayer(l, True, m) Then
                            pFeatLayer = iILayer
                        End If
                    Next
                Else
                    If Check_IsCellLayer(l, False, 0) Then pFeatLayer = pLayer
                End If
                If Not pFeatLayer Is Nothing Then

                    pFeatClass = pFeatLayer.FeatureClass
                    pQFilter = New QueryFilter
                    cwherestring = singletonSBAS.AltIDFld & "="
                    ' Single quotes are doubled so the value stays one SQL literal; for example,
                    ' A'1 becomes 'A''1'.
                    cwherestring = cwherestring & "'" & Replace(strAltID, "'", "''") & "'"
                    pQFilter.WhereClause = cwherestring
                    pTable = pFeatClass
                    pCursor = pTable.Search(pQFilter, False)
                    pRow = pCursor.NextRow

                    If Not pRow Is Nothing Then
                        ' The graphics-based selection calls run before the selection set is read,
                        ' so the features updated below are whatever selection that sequence
                        ' leaves.
                        ConvertFeaturesToGraphics()
                        SelectAll()
                        SelectbyGraphics()
                        ' This points at the top-level map layer l, not at a group child, so the
                        ' selection that is read belongs to that top-level layer.
                        pFeatLayer = pLayer
                        pFeatSelection = pFeatLayer
                        pFeatClass = pFeatLayer.FeatureClass


                        pSelectionSet = pFeatSelection.SelectionSet
                        pSelectionSet.Search(Nothing, False, pFCurCells)
                        pCellFeature = pFCurCells.NextFeature

                        ' Both field positions come from the selection cursor, so every feature in
                        ' the loop is read and written with the same layout.
                        iCellIndexID = pFCurCells.FindField(singletonSBAS.IDFld)

                        Dim iResField As Integer
                        iResField = pFCurCells.FindField(singletonSBAS.ResidualFld)
                        While Not pCellFeature Is Nothing
                            sStoreCellID = pCellFeature.Value(iCellIndexID)
                            ' Each feature's residual is looked up by its own cell ID. A cell ID
                            ' missing from the alternative raises an error that the handler logs.
                            dblResidual = theAlternative.GetCell(sStoreCellID).Residual
                            pCellFeature.Value(iResField) = dblResidual
                            pCellFeature.Store()
                            pCellFeature = pFCurCells.NextFeature
                        End While
                        pDoc.ActiveView.Refresh()

                        pFCurCells.Flush()
                        pFCurCells = Nothing

                        ClearGraphics()
                        pRow = pCursor.NextRow

                    End If

                End If
            Next
        Else
            ' When the caller passed no cell ID, the ID is taken from the first selected row,
            ' which is also the row written below.
            If String.IsNullOrEmpty(strCellID) Then strCellID = pRow.Value(pCursor.FindField(singletonSBAS.IDFld))
            dblResidual = theAlternative.GetCell(strCellID).Residual
            Dim iResField As Integer
            iResField = pCursor.FindField(singletonSBAS.ResidualFld)

            dblResidual = theAlternative.GetCell(strCellID).Residual
            pRow.Value(iResField) = dblResidual
            pRow.Store()

            ClearGraphics()
            pDoc.ActiveView.Refresh()

        End If
        pCursor.Flush()
        ' In the polyline path pFCurCells is set to Nothing after use, so this guard skips a
        ' second Flush.
        If Not pFCurCells Is Nothing Then pFCurCells.Flush()
        pCursor = Nothing
        pFCurCells = Nothing


        Exit Sub
L0:
        ' Error 13 resumes at the next statement, so an unconvertible value skips only the
        ' failing step. Code -2147217327 ends the routine without logging, and any other error,
        ' such as no selected feature or a cell missing from the alternative, is logged.
        If Err.Number = 13 Then

            Resume Next

        End If
        If Err.Number = -2147217327 Then Exit Sub
        WriteErrorMsg(CStr(Err.Number), Err.Description, "StoreResidual")
    End Sub
    ''' <summary>
    ''' Stores the cell name and Residual value in a cell feature
    ''' </summary>
    ''' <param name="pCellFeature">Current Cell Feature</param>
    ''' <param name="pCFeatCur">Current Cell Feature Cursor</param>
    ''' <param name="strCellID">Current Cell ID</param>
    ''' <param name="theAlternative">Current SBAS Alternative</param>
    ''' <remarks></remarks>
    Public Sub StoreResidualbyCell(ByRef pCellFeature As IFeature, ByRef pCFeatCur As IFeatureCursor, ByRef strCellID As String, ByRef theAlternative As SBAS2001.Alternative)
        On Error GoTo L0
        ' Field positions come from pCFeatCur, so the cursor must be over the same class as
        ' pCellFeature.
        Dim iCellIndexName As Short = pCFeatCur.FindField(singletonSBAS.NameFld)
        Dim iCellIndexRes As Short = pCFeatCur.FindField(singletonSBAS.ResidualFld)
        Dim cCellObj As SBAS2001.Cell
        cCellObj = theAlternative.GetCell(strCellID)
        Dim eCellnames As String
        eCellnames = cCellObj.Label
        ' Name and residual are stored separately, so a failure in the second write leaves the
        ' name already saved.
        pCellFeature.Value(iCellIndexName) = eCellnames
        pCellFeature.Store()
        Dim dblResidual As Double
        dblResidual = cCellObj.Residual
        pCellFeature.Value(iCellIndexRes) = dblResidual
        pCellFeature.Store()
        pCFeatCur.Flush()

        Exit Sub
L0:
        ' Error 91 resumes at the next statement. If the cell object is Nothing, the label write
        ' gets an unset string and the residual is written as 0.
        If Err.Number = 91 Then

            Resume Next

        End If
        WriteErrorMsg(CStr(Err.Number), Err.Description, "StoreResidualbyCell")
    End Sub


    ''' <summary>
    ''' Stores the cell names and Residual values in the rows found by a query
    ''' </summary>
    ''' <param name="pFeatClass">Current Feature Class</param>
    ''' <param name="pQFilter">Current Query Filter</param>
    ''' <param name="ci">Index of Field Location</param>
    ''' <param name="theAlternative">Current SBAS Alternative</param>
    ''' <remarks></remarks>
    Public Sub StoreResidual2(ByRef pFeatClass As IFeatureClass, ByRef pQFilter As IQueryFilter, ByRef ci As Short, ByRef theAlternative As SBAS2001.Alternative)
        On Error GoTo L0
        pTable = pFeatClass
        ' Each row matching pQFilter gets the label and residual of the cell whose ID sits in its
        ' field at index ci.
        pCursor = pTable.Search(pQFilter, False)
        pRow = pCursor.NextRow
        Dim sCellID As String
        Dim iCellNameField As Integer
        Dim pCurCell As ICursor
        Dim pCellRow As IRow
        Dim pSearch As IQueryFilter
        Dim sCellIDSearching As String
        Dim sCellNames As String
        While Not pRow Is Nothing
            sCellID = pRow.Value(ci)


            pSearch = New QueryFilter
            sCellIDSearching = singletonSBAS.IDFld & "="
            sCellIDSearching = sCellIDSearching & "'" & Replace(sCellID, "'", "''") & "'"
            pSearch.WhereClause = sCellIDSearching
            ' The same table is searched again for every row whose ID field equals that cell ID,
            ' and this includes the outer row itself.
            pCurCell = pTable.Search(pSearch, False)
            pCellRow = pCurCell.NextRow
            iCellNameField = pCursor.FindField(singletonSBAS.NameFld)

            While Not pCellRow Is Nothing
                Dim pcell
                pcell = theAlternative.GetCell(sCellID)
                ' A cell unknown to the alternative is created from the matching row's name value.
                ' The new ID is written into field ci of that matching row and also replaces
                ' sCellID for the writes that follow.
                If pcell Is Nothing Then
                    sCellID = theAlternative.CreateCell(pCellRow.Value(iCellNameField), True)
                    pcell = theAlternative.GetCell(sCellID)
                    pCellRow.Value(ci) = sCellID
                    pCellRow.Store()

                End If
                Dim iResField As Short
                Dim dblResidual As Double
                dblResidual = theAlternative.GetCell(sCellID).Residual
                sCellNames = pcell.Label.ToString
                ' The label and residual are written to the outer row, not to pCellRow, so the
                ' outer row is stored again once for each row that shares its ID.
                pRow.Value(iCellNameField) = sCellNames
                pRow.Store()
                iResField = pCursor.FindField(singletonSBAS.ResidualFld)
                dblResidual = theAlternative.GetCell(sCellID).Residual
                pRow.Value(iResField) = dblResidual
                pRow.Store()

                pCellRow = pCurCell.NextRow
            End While
            pRow = pCursor.NextRow
        End While

        Exit Sub
L0:
        WriteErrorMsg(CStr(Err.Number), Err.Description, "StoreResidual2")
    End Sub

    ''' <summary>
    ''' Gets the SBAS File from the SBAS Layer Table
    ''' </summary>
    ''' <param name="LayerLoc">Short parameter identify the layer in the document</param>
    ''' <returns>SBAS File</returns>
    ''' <remarks></remarks>
    Public Function SBASFileFromLayer(ByRef LayerLoc As Short) As String
        Dim i As Short
        Dim p As Object = Nothing
        Dim pflayer As IFeatureLayer
        Dim compositelayer As ICompositeLayer
        Dim glayer As IGroupLayer
        Dim pSpatfilter As ISpatialFilter
        Dim iValField As Short
        Dim AltID As Object = Nothing
        Dim AltName As String = String.Empty
        Dim strSBASFile As String : strSBASFile = String.Empty

        On Error GoTo L0
        pApp = singletonSBAS.App
        pDoc = pApp.Document
        pMap = pDoc.FocusMap
        ' LayerLoc indexes the focus map's top-level layers through the map's default Layer
        ' property.
        pLayer = pMap(LayerLoc)
        If TypeOf pLayer Is IGroupLayer Then
            glayer = pDoc.FocusMap(LayerLoc)
            compositelayer = glayer
            ' Each pass overwrites pLayer, so for a group layer the last child is used; a group of
            ' three children yields the child at index 2.
            For i = 0 To compositelayer.Count - 1
                pLayer = compositelayer(i)
            Next

        End If
        pFeatLayer = pLayer
        pFeatClass = pFeatLayer.FeatureClass
        pTable = pFeatClass

        pSpatfilter = New SpatialFilter
        ' Only rows with a non-empty SBAS file field qualify, and the first of them supplies the
        ' file, alternative name and alternative ID.
        pSpatfilter.WhereClause = singletonSBAS.SBASFld & "<> ''"
        pCursor = pTable.Search(pSpatfilter, False)

        If Not pCursor Is Nothing Then
            pRow = pCursor.NextRow
            iValField = pTable.FindField(singletonSBAS.SBASFld)
            strSBASFile = pRow.Value(iValField)
            Dim iNameValField As Integer
            iNameValField = pTable.FindField(singletonSBAS.AltNameFld)
            AltName = pRow.Value(iNameValField)
            Dim iAltIDField As Integer
            iAltIDField = pTable.FindField(singletonSBAS.AltIDFld)
            AltID = pRow.Value(iAltIDField)
            pRow = pCursor.NextRow


        End If

        ' ReDim without Preserve clears any record from an earlier call. When an error ends the
        ' routine before this point, the earlier contents stay in place.
        ReDim strSBASArray(1)

        strSBASArray(0).AltName = AltName
        strSBASArray(0).ID = AltID
        strSBASArray(0).SBASFile = strSBASFile

        SBASFileFromLayer = strSBASFile
        pCursor.Flush()

        pCursor = Nothing

        Exit Function
L0:
        ' Error 91 returns "empty", for example when no row matched and pRow is Nothing. The two
        ' listed codes return Nothing without logging, and every other error is logged.
        If Err.Number = 91 Then
            SBASFileFromLayer = "empty"
        ElseIf Err.Number = 5 Or Err.Number = -2147216086 Then

        Else
            WriteErrorMsg(CStr(Err.Number), Err.Description, "SBASFileFromLayer")
        End If
    End Function
    ''' <summary>
    ''' Get Feature Layer from SBAS ID Field
    ''' </summary>
    ''' <param name="strID">SBAS Id </param>
    ''' <returns>Feature Layer</returns>
    ''' <remarks></remarks>
    Public Function GetLayerbySBASID(ByRef strID As String) As ILayer
        On Error GoTo L0
        Dim tempLayer As ILayer

        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap

        ' A match inside a group only leaves the child loop, while a match on an ungrouped layer
        ' ends the walk. For example, with a matching group child followed by a matching plain
        ' layer, the plain layer is returned.
        For j As Short = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(j)
            If TypeOf pLayer Is IGroupLayer Then

                Dim iCompositeLayer As IGroupLayer = CType(pLayer, IGroupLayer)
                Dim iSecCompositeLayer As ICompositeLayer = CType(iCompositeLayer, ICompositeLayer)
                Dim pILayer As ILayer
                For l As Short = 0 To iSecCompositeLayer.Count - 1

                    pILayer = iSecCompositeLayer.Layer(l)
                    If Check_IsSBASLayer(j, True, l) Then
                        pLayer = pILayer
                        pFeatLayer = pLayer
                        pFeatClass = pFeatLayer.FeatureClass
                        pTable = pFeatClass
                        pSFilt = New SpatialFilter
                        pSFilt.WhereClause = singletonSBAS.IDFld & "='" & Replace(strID, "'", "''") & "'"
                        pCursor = pTable.Search(pSFilt, False)
                        If Not pCursor.NextRow Is Nothing Then
                            tempLayer = pLayer
                            Exit For
                        End If
                    End If
                Next
            Else
                If Check_IsSBASLayer(j, False, 0) Then
                    pFeatLayer = pLayer
                    pFeatClass = pFeatLayer.FeatureClass
                    pTable = pFeatClass
                    pSFilt = New SpatialFilter
                    pSFilt.WhereClause = singletonSBAS.IDFld & "='" & Replace(strID, "'", "''") & "'"
                    pCursor = pTable.Search(pSFilt, False)
                    If Not pCursor.NextRow Is Nothing Then
                        tempLayer = pLayer
                        Exit For
                    End If
                End If
            End If
        Next
        ' If no SBAS layer was queried, pCursor may be Nothing here. The error is then logged and
        ' tempLayer, still Nothing, is returned.
        pCursor.Flush()
        pCursor = Nothing

        GetLayerbySBASID = tempLayer

        Exit Function

L0:
        WriteErrorMsg(CStr(Err.Number), Err.Description, "GetLayerbySBASID")
        GetLayerbySBASID = tempLayer
    End Function

    ''' <summary>
    ''' Get Layer ID by Alternative ID Field
    ''' </summary>
    ''' <param name="strAltID">Alternative ID</param>
    ''' <returns>Layer ID </returns>
    ''' <remarks></remarks>
    Public Function GetLayerIDbyAltID(ByRef strAltID As String) As Short
        ' Returns the top-level index of the layer that holds a row for strAltID, or of the group
        ' containing it. The walk continues past group matches as in GetLayerbySBASID, and 0 is
        ' returned when nothing matches.
        On Error GoTo L0
        Dim i As Integer
        Dim pFlayer As ILayer

        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap

        For j As Short = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(j)

            If TypeOf pLayer Is IGroupLayer Then

                Dim iCompositeLayer As IGroupLayer = CType(pLayer, IGroupLayer)
                Dim iSecCompositeLayer As ICompositeLayer = CType(iCompositeLayer, ICompositeLayer)
                Dim pILayer As ILayer
                For l As Short = 0 To iSecCompositeLayer.Count - 1

                    pILayer = iSecCompositeLayer.Layer(l)
                    If Check_IsSBASLayer(j, True, l) Then
                        pLayer = pILayer
                        pFeatLayer = pLayer
                        pFeatClass = pFeatLayer.FeatureClass
                        pTable = pFeatClass
                        pSFilt = New SpatialFilter
                        pSFilt.WhereClause = singletonSBAS.AltIDFld & "='" & Replace(strAltID, "'", "''") & "'"
                        pCursor = pTable.Search(pSFilt, False)
                        If Not pCursor.NextRow Is Nothing Then
                            GetLayerIDbyAltID = j
                            Exit For
                        End If
                    End If
                Next
            Else
                If Check_IsSBASLayer(j, False, 0) Then
                    pFeatLayer = pLayer
                    pFeatClass = pFeatLayer.FeatureClass
                    pTable = pFeatClass
                    pSFilt = New SpatialFilter
                    pSFilt.WhereClause = singletonSBAS.AltIDFld & "='" & Replace(strAltID, "'", "''") & "'"
                    pCursor = pTable.Search(pSFilt, False)
                    If Not pCursor.NextRow Is Nothing Then
                        GetLayerIDbyAltID = j
                        Exit For
                    End If
                End If
            End If
        Next
        pCursor.Flush()
        pCursor = Nothing

        Exit Function

L0:
        ' Error 91 most plainly arises at the Flush when no SBAS layer was queried and pCursor is
        ' Nothing. The message is shown and 0 is returned.
        If Err.Number = 91 Then
            MsgBox("No layers exist in the table of contents.", MsgBoxStyle.OkOnly)
            Exit Function
        End If
        WriteErrorMsg(CStr(Err.Number), Err.Description, "GetLayerIDbyAltID")
    End Function
    ''' <summary>
    ''' Get Layer Sequence ID
    ''' </summary>
    ''' <param name="pSearchLayer">Name of Layer</param>
    ''' <returns>Sequence Id of current layer</returns>
    ''' <remarks></remarks>
    Public Function GetLayerSequenceID(ByRef pSearchLayer As ILayer) As Short
        On Error GoTo L0

        Dim pFLayer As IFeatureLayer
        ' The local pLayer and pSFilt hide the module fields, so this routine leaves the shared
        ' pLayer unchanged but still replaces pDoc and pMap.
        Dim pLayer As ILayer
        Dim pCompLayer As ICompositeLayer
        Dim pGroupLayer As IGroupLayer
        Dim pMxDoc As IMxDocument
        Dim pNextLayer As ILayer
        Dim i As Short
        Dim ii As Short
        Dim iNewLayer As Short
        Dim strLayerName As String
        Dim strGroup As String
        Dim pSFilt As ISpatialFilter

        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap

        For j As Short = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(j)
            If TypeOf pLayer Is IGroupLayer Then

                Dim iCompositeLayer As IGroupLayer = CType(pLayer, IGroupLayer)
                Dim iSecCompositeLayer As ICompositeLayer = CType(iCompositeLayer, ICompositeLayer)
                Dim pILayer As ILayer
                For l As Short = 0 To iSecCompositeLayer.Count - 1

                    pILayer = iSecCompositeLayer.Layer(l)
                    ' Layers are matched by name only, so two layers with the same name give the
                    ' index of whichever the walk settles on.
                    If pILayer.Name = pSearchLayer.Name Then
                        iNewLayer = j
                        GetLayerSequenceID = iNewLayer
                        ' A match inside a group only ends the child loop, so a later group match
                        ' or a top-level match replaces the index. When no name matches, 0 is
                        ' returned.
                        Exit For
                    End If
                Next
            Else
                If pLayer.Name = pSearchLayer.Name Then
                    iNewLayer = j
                    GetLayerSequenceID = iNewLayer
                    Exit Function
                End If
            End If


        Next

        Exit Function
L0:
        WriteErrorMsg(CStr(Err.Number), Err.Description, "GetLayerSequenceID")

    End Function

End Module
