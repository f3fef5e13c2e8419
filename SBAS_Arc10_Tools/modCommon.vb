' Helper routines for an ArcMap session: they find map layers by name or position, switch layer
' selectability, select and zoom, turn selected features into graphics, run built-in commands by
' UID, open and close edit sessions, delete selected features, and export, open or delete
' shapefiles. The running application is reached in two ways: by scanning the Application
' Reference Object Table for the first entry that implements IMxApplication, or through the shared
' frmSingletonSBAS instance, whose App, Doc and Map properties many routines read. The
' module-level fields pApp, pDoc, pMap, pLayer and pFeatLayer are assigned by several routines, so
' a value one call leaves in them is not dependable in another. Layer searches look at top-level
' layers and at most one level inside group layers. Most routines trap errors and pass the number,
' description and a routine label to WriteErrorMsg instead of raising them to the caller.
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.ArcCatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.GISClient
Imports ESRI.ArcGIS.NetworkAnalyst
Imports ESRI.ArcGIS.LocatorUI
Imports ESRI.ArcGIS.Output
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports System.IO
Imports System.IO.Path
Imports Microsoft.VisualBasic

Module modCommon

    ''' <summary>
    ''' Module-wide working references. Several routines assign these instead of declaring locals,
    ''' so what they hold reflects whichever routine ran last; SelectbyShape reads pApp without
    ''' setting it first.
    ''' </summary>
    Private pAppROT As ESRI.ArcGIS.Framework.AppROT
    Private pApp As ESRI.ArcGIS.Framework.IApplication
    Private pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private pMap As ESRI.ArcGIS.Carto.IMap
    Private pLayer As ESRI.ArcGIS.Carto.ILayer
    Private pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
    Private pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Private pTable As ESRI.ArcGIS.Geodatabase.ITable
    Private pCursor As ESRI.ArcGIS.Geodatabase.ICursor
    Private pRow As ESRI.ArcGIS.Geodatabase.IRow
    Private pFeatSelection As ESRI.ArcGIS.Carto.IFeatureSelection
    Private pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
    Private i As Int16

    ''' <summary>
    ''' Set once when the module is initialized, so every routine that reads singletonSBAS.App, Doc
    ''' or Map works against this one shared form instance rather than a fresh lookup.
    ''' </summary>
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton

    ' This procedure will loop through and set the selectible property for all layers in the map file
    Public Function SetSelectableAllLayers()
        ' Makes every feature layer selectable, at the top level and one group deep. Group
        ' children that are not feature layers are skipped.
        On Error GoTo ErrHand
        Dim k As Int16, j As Int16, pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer, pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pMap = singletonSBAS.Map
        Dim pLayer2 As ESRI.ArcGIS.Carto.ILayer
        For j = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(j)
            ' Group layers are tested first because their children are reached only through
            ' ICompositeLayer, which exposes Count and Layer(k) for the direct members.
            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pLayer
                pCompLayer = pGroupLayer
                For k = 0 To pCompLayer.Count - 1
                    pLayer2 = pCompLayer.Layer(k)
                    If TypeOf pLayer2 Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                        pFeatLayer = pLayer2
                        pFeatLayer.Selectable = True
                    End If
                Next
            ElseIf TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                    pFeatLayer = pLayer
                    pFeatLayer.Selectable = True
                End If
            Else
                Exit Function
            End If
        Next j

        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "SetSelectableAllLayers")
    End Function

    ''' <summary>
    ''' Clears Selectable on feature layers at the top level and one group deep, the reverse of
    ''' SetSelectableAllLayers, so map-level selection tools pass over them until
    ''' SetSelectableAllLayers or SetSelectableSBASLayers turns them back on.
    ''' </summary>
    Public Function SetUnSelectableAllLayers()
        On Error GoTo ErrHand
        ' GetpDoc is called for its side effect of refreshing the module fields pApp and pDoc from
        ' the running-object table; the map itself comes from GetpMap, that is, from the
        ' singleton.
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = GetpDoc()
        Dim pMap As ESRI.ArcGIS.Carto.IMap = GetpMap()
        Dim k As Int16, j As Int16, pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer, pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pLayer2 As ESRI.ArcGIS.Carto.ILayer
        For j = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(j)
            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pLayer
                pCompLayer = pGroupLayer
                For k = 0 To pCompLayer.Count - 1
                    pLayer2 = pCompLayer.Layer(k)
                    If TypeOf pLayer2 Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                        pFeatLayer = pLayer2
                        pFeatLayer.Selectable = False
                    End If
                Next
            ElseIf TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                    pFeatLayer = pLayer
                    pFeatLayer.Selectable = False
                End If
            Else
                Exit Function
            End If
        Next j

        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "SetUnSelectableAllLayers")
    End Function

    ''' <summary>
    ''' Leaves selectable only the feature layers that Check_IsSBASLayer accepts and makes every
    ''' other feature layer unselectable. The position is passed rather than the layer: a top-level
    ''' layer j as (j, False, Nothing), and child k of group j as (j, True, k).
    ''' </summary>
    Public Function SetSelectableSBASLayers()

        On Error GoTo ErrHand
        Dim k As Int16, j As Int16, pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer, pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pMap = singletonSBAS.Map
        Dim pLayer2 As ESRI.ArcGIS.Carto.ILayer

        For j = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(j)
            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pLayer
                pCompLayer = pGroupLayer
                For k = 0 To pCompLayer.Count - 1
                    pLayer2 = pCompLayer.Layer(k)
                    If TypeOf pLayer2 Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                        pFeatLayer = pLayer2
                        If Check_IsSBASLayer(j, True, k) Then
                            pFeatLayer.Selectable = True
                        Else
                            pFeatLayer.Selectable = False
                        End If
                    End If
                Next
            ElseIf TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                    pFeatLayer = pLayer
                    If Check_IsSBASLayer(j, False, Nothing) Then
                        pFeatLayer.Selectable = True
                    Else
                        pFeatLayer.Selectable = False
                    End If
                End If
            Else
                Exit Function
            End If
        Next j

        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "SetSelectableSBASLayers")
    End Function

    'get layer feature from combo
    Public Function GetLayerbyName(ByRef strLayerName As String) As ESRI.ArcGIS.Carto.IFeatureLayer

        '**************************************************************************************************
        On Error GoTo ErrHand
        ' Returns the first layer whose trimmed name equals the trimmed argument, checking
        ' non-group top-level layers and the direct children of each group in map order; a group's
        ' own name is never compared. For example, " Wells " matches a layer named "Wells". The
        ' match is assigned to an IFeatureLayer, so a matching layer of another kind fails the
        ' cast, goes to the handler and leaves Nothing. With no match the result stays Nothing.
        ' Errors are reported under the label GetLayerfromCombo.
        Dim j As Int16
        '**************************************************************************************************
        Dim pMap = singletonSBAS.Map, k As Int16, pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        Dim pCurGrpLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim pTmpLayer As ESRI.ArcGIS.Carto.ILayer
        For j = 0 To pMap.LayerCount - 1
            If (TypeOf pMap.Layer(j) Is ESRI.ArcGIS.Carto.IGroupLayer) Then
                pCurGrpLayer = pMap.Layer(j)
                pCompLayer = pCurGrpLayer
                For k = 0 To pCompLayer.Count - 1
                    pTmpLayer = pCompLayer.Layer(k)
                    If (Trim(pTmpLayer.Name) = Trim(strLayerName)) Then
                        pFeatLayer = pTmpLayer
                        GetLayerbyName = pFeatLayer
                        Exit Function
                    End If
                Next
            Else
                If (Trim(pMap.Layer(j).Name) = Trim(strLayerName)) Then
                    pFeatLayer = pMap.Layer(j)
                    GetLayerbyName = pFeatLayer
                    Exit Function
                End If
            End If
        Next j

        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "GetLayerfromCombo")
    End Function


    'export features
    Public Sub ExportFeatures(ByRef pInDsName As ESRI.ArcGIS.Geodatabase.IDatasetName, ByRef strPath As String, ByRef strFileName As String)

        '*****************************************************************************************************************
        On Error GoTo err_
        ' Copies the dataset named by pInDsName into a new shapefile in folder strPath, prompting
        ' for another name until the file does not exist. strFileName is expected to carry a
        ' four-character extension, since its last four characters are cut off to make the base of
        ' the suggested names: "wells.shp" gives "wells", so the prompts suggest "wells1", then
        ' "wells2". A name shorter than four characters makes Left fail and goes to the handler.
        Dim pFeatExport As ExportOperation
        Dim pOutDsName As IDatasetName
        Dim pOutWorkspace As IWorkspace
        Dim pOutDs As IDataset
        Dim pShapeWorkspaceFact As IWorkspaceFactory
        Dim i As Int16
        Dim pOutWorkName As IWorkspaceName
        Dim strTempName As String
        '**************************************************************************************************

        'create shapefile workspace
        pShapeWorkspaceFact = New ShapefileWorkspaceFactory

        'open shapefile workspace
        pOutWorkspace = pShapeWorkspaceFact.OpenFromFile(strPath, 0)

        'Create output workspacename
        pOutDs = pOutWorkspace
        ' The workspace's FullName is an IWorkspaceName, which the output FeatureClassName needs
        ' so the export knows which folder to write into.
        pOutWorkName = pOutDs.FullName
        strTempName = Left(strFileName, Len(strFileName) - 4)

        'find a file name not yet used
        i = 1
        Dim bTestFile As Boolean
        bTestFile = True
        Do While bTestFile = True
            'add .shp extension to user-entered names
            If Right(strFileName, 4) <> ".shp" Then strFileName = strFileName & ".shp"
            ' File_Exists is called in file mode, so Dir matches only ordinary files; a folder
            ' with the same name does not count as a clash.
            If File_Exists(strPath & "\" & strFileName, False) = False Then
                bTestFile = False
            Else
                strFileName = InputBox("Filename, " & strFileName & ", already exists.  " & vbNewLine & vbNewLine & _
                       "Please enter a new name.", "New Filename", strTempName & i)
                ' Raising i changes the suggestion offered by the next prompt, so repeated clashes
                ' propose "name1", "name2", "name3" in turn.
                i = i + 1

                bTestFile = True
            End If
        Loop

        'create feature class name for export output
        pOutDsName = New FeatureClassName
        pOutDsName.Name = strFileName
        pOutDsName.WorkspaceName = pOutWorkName

        'export to shapefile
        pFeatExport = New ExportOperation
        ' The three Nothing arguments leave out a query filter, a selection set and an output
        ' geometry definition, so the whole dataset is exported with default geometry settings;
        ' the final 0 is the parent window handle.
        pFeatExport.ExportFeatureClass(pInDsName, Nothing, Nothing, Nothing, pOutDsName, 0)

        Exit Sub

err_:
        'Handle file already exists
        If Err.Number = -2147220987 Then
            strFileName = InputBox("Filename, " & strFileName & ", already exists.  " & vbNewLine & vbNewLine & _
                 "Please enter a new name.", "New Filename", strTempName & i)
            Resume Next
        End If

        Call WriteErrorMsg(Err.Number, Err.Description, "ExportFeatures")
    End Sub

    ''' <summary>
    ''' Returns the first running application in the Application Reference Object Table that
    ''' implements IMxApplication, or Nothing when none does. With several ArcMap sessions open, the
    ''' order of the table decides which one is returned. No error trap is set, so failures reach
    ''' the caller.
    ''' </summary>
    Public Function GetpApp() As ESRI.ArcGIS.Framework.IApplication

        Dim j As Int16
        Dim pAppROT As ESRI.ArcGIS.Framework.IAppROT
        'set the return value to nothing
        GetpApp = Nothing

        'get the current application
        pAppROT = New ESRI.ArcGIS.Framework.AppROT

        'loop through the Application Reference Object Table
        '(AppROT) looking for an ArcMap application
        For j = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(j) Is IMxApplication Then
                GetpApp = pAppROT.Item(j)
                Exit For
            End If
        Next j

    End Function

    ''' <summary>
    ''' Repeats the table scan of GetpApp but stores the match in the module field pApp and returns
    ''' its document, also kept in pDoc. When no ArcMap entry is found, pApp keeps whatever an
    ''' earlier routine left there; if that is Nothing, reading Document fails, WriteErrorMsg is
    ''' called and the function returns Nothing.
    ''' </summary>
    Public Function GetpDoc() As ESRI.ArcGIS.ArcMapUI.IMxDocument

        On Error GoTo ErrHand

        Dim k As Int16
        pAppROT = New ESRI.ArcGIS.Framework.AppROT

        For k = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(k) Is IMxApplication Then
                pApp = pAppROT.Item(k)
                Exit For
            End If
        Next k

        pDoc = pApp.Document
        Return pDoc

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "GetpDoc")
    End Function

    ''' <summary>
    ''' Returns the singleton's map directly, without a table scan and without an error trap.
    ''' </summary>
    Public Function GetpMap() As ESRI.ArcGIS.Carto.IMap
        GetpMap = singletonSBAS.Map
    End Function

    Public Sub Add2GroupLayer(ByRef strAltName As String, ByRef pLayer As ESRI.ArcGIS.Carto.ILayer)

        On Error GoTo ErrHand

        Dim i As Int16, pNewGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        ' The module fields pDoc and pMap are overwritten here, and pMap becomes the document's
        ' focus map rather than the singleton's Map property.
        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap
        ' Moves pLayer out of the top level and into the group named strAltName, creating that
        ' group when none exists. The layer goes into the first top-level group with this exact
        ' name. This match is not trimmed, unlike the check in GroupNameExists.
        If GroupNameExists(strAltName) = True Then
            For i = 0 To pMap.LayerCount - 1
                If TypeOf pMap.Layer(i) Is ESRI.ArcGIS.Carto.IGroupLayer Then
                    pNewGroupLayer = pMap.Layer(i)
                    If pNewGroupLayer.Name = strAltName Then
                        pNewGroupLayer.Add(pLayer)
                        pMap.DeleteLayer(pLayer)
                        Exit For
                    End If
                End If
            Next i
        Else
            pNewGroupLayer = New ESRI.ArcGIS.Carto.GroupLayer
            pNewGroupLayer.Name = Trim(strAltName)
            pMap.DeleteLayer(pLayer)
            pNewGroupLayer.Add(pLayer)
            pMap.AddLayer(pNewGroupLayer)
        End If

        ' Refresh redraws the map and UpdateContents rebuilds the table of contents, so the new
        ' grouping shows at once.
        pDoc.ActiveView.Refresh()

        pDoc.UpdateContents()

        Exit Sub


ErrHand:
        If Err.Number = 5 Then Resume Next 'system cannot find the path specified, but continue.  This error arises when MapDocument path does not exist when rebuilding from analysis results doc.

        Call WriteErrorMsg(Err.Number, Err.Description, "Add2GroupLayer")
    End Sub

    ''' <summary>
    ''' Returns True when any top-level group layer's name equals strGroupName after trimming spaces
    ''' from the argument only; the group name itself is not trimmed, so a group named "Wells"
    ''' matches " Wells " but a group named " Wells" does not match "Wells". Nested groups are not
    ''' checked. With no match the default False is returned. As a side effect the module fields
    ''' pApp, pDoc and pMap are reset from the singleton.
    ''' </summary>
    Public Function GroupNameExists(ByRef strGroupName As String) As Boolean

        On Error GoTo ErrHand


        Dim i As Int16
        pApp = singletonSBAS.App
        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        For i = 0 To pMap.LayerCount - 1
            If TypeOf pMap.Layer(i) Is ESRI.ArcGIS.Carto.IGroupLayer Then
                Dim pGroupLayer = DirectCast(pMap.Layer(i), IGroupLayer)

                If pGroupLayer.Name = Trim(strGroupName) Then
                    GroupNameExists = True
                End If
            End If
        Next i


        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "GroupNameExists")
    End Function


    ''' <summary>
    ''' Finds ArcMap in the running-object table, then looks up a built-in command in the document's
    ''' command bars by its fixed UID and executes it as if the user had clicked it. Which command
    ''' runs depends only on that UID.
    ''' </summary>
    Public Sub SelectbyGraphics()

        On Error GoTo ErrHand


        Dim pUID As ESRI.ArcGIS.esriSystem.UID
        Dim pCommandItem As ESRI.ArcGIS.Framework.ICommandItem
        Dim k As Int16

        pUID = New UID

        pAppROT = New ESRI.ArcGIS.Framework.AppROT

        For k = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(k) Is IMxApplication Then
                pApp = pAppROT.Item(k)
                Exit For
            End If
        Next k

        pUID.Value = "{57610895-4F78-11D2-AAAB-000000000000}"

        pCommandItem = pApp.Document.CommandBars.Find(pUID)
        pCommandItem.Execute()

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "SelectbyGraphics")
    End Sub

    ''' <summary>
    ''' Removes the graphic elements of the focus map's graphics container and redraws the view.
    ''' DeleteAllElements clears the whole container, not just selected elements, so graphics added
    ''' by ConvertFeaturesToGraphics or other tools go as well.
    ''' </summary>
    Public Sub ClearGraphics()

        On Error GoTo ErrHand


        pApp = singletonSBAS.App()

        Dim pDoc As IMxDocument = singletonSBAS.App.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pDoc.FocusMap
        Dim pActiveView As IActiveView = pMap
        Dim pEditor As ESRI.ArcGIS.Editor.IEditor = pApp.FindExtensionByName("ESRI Object Editor")
        Dim pGraphicsContainer As IGraphicsContainer = pActiveView.GraphicsContainer
        Dim pGraphicsSel As IGraphicsContainerSelect = pGraphicsContainer
        Dim pElementsEnum As IEnumElement = pGraphicsSel.SelectedElements


        pGraphicsContainer.DeleteAllElements()
        pDoc.ActiveView.Refresh()


        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "ClearGraphics")
    End Sub

    ''' <summary>
    ''' Copies the geometry of selected features in the focus map, across all of its layers, into
    ''' new graphic elements on the map's graphics container, then redraws only the graphics phase.
    ''' Points map to marker elements, polylines to line elements and polygons to polygon elements.
    ''' The application comes from the running-object table and is stored in the module fields pApp
    ''' and pDoc.
    ''' </summary>
    Public Sub ConvertFeaturesToGraphics()

        On Error GoTo ErrHand


        Dim k As Int16
        pAppROT = New ESRI.ArcGIS.Framework.AppROT

        For k = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(k) Is IMxApplication Then
                pApp = pAppROT.Item(k)
                Exit For
            End If
        Next k

        Dim pElement As IElement, pEnumFeat As IEnumFeature, pFeature As IFeature, pGraphicsContainer As IGraphicsContainer, _
            pActiveview As IActiveView

        pElement = Nothing

        pDoc = pApp.Document
        pGraphicsContainer = pDoc.FocusMap

        ' FeatureSelection enumerates the selected features of every layer in the map; Reset
        ' places it before the first item so that Next starts from the beginning.
        pEnumFeat = pDoc.FocusMap.FeatureSelection()
        pEnumFeat.Reset()

        pFeature = pEnumFeat.Next

        Do Until pFeature Is Nothing

            Select Case pFeature.Shape.GeometryType
                Case esriGeometryType.esriGeometryPoint
                    pElement = New MarkerElement

                Case esriGeometryType.esriGeometryPolyline
                    pElement = New LineElement

                Case esriGeometryType.esriGeometryPolygon
                    pElement = New PolygonElement

            End Select


            If pElement Is Nothing = False Then

                pElement.Geometry = pFeature.Shape
                ' The geometry is assigned before the element is added, so it appears at the
                ' feature's location; the second argument is the z-order value passed to
                ' AddElement.
                pGraphicsContainer.AddElement(pElement, 0)

            End If

            pFeature = pEnumFeat.Next

        Loop

        pActiveview = pDoc.FocusMap
        ' Only the graphics draw phase is redrawn, which is enough to show the new elements
        ' without redrawing the layers.
        pActiveview.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "ConvertFeaturestoGraphics")
    End Sub

    ''' <summary>
    ''' Selects map features that fall within the geometry of the last selected graphic element. It
    ''' reads the module field pApp without looking it up, so an earlier routine such as GetpDoc,
    ''' SelectbyGraphics or ConvertFeaturesToGraphics must have set it. The loop walks the whole
    ''' enumeration and keeps only the final element's geometry, so with three selected graphics
    ''' only the third counts. That geometry is assigned to an IPolygon, so a non-polygon graphic
    ''' fails the cast and goes to WriteErrorMsg; with no graphic selected pGeo stays Nothing.
    ''' </summary>
    Public Sub SelectbyShape()

        On Error GoTo ErrHand


        Dim pElement As IElement, pPolygon As IPolygon
        Dim pGeo As IGeometry = Nothing
        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        Dim pActiveView As IActiveView, pGraphicsContainer As IGraphicsContainer, _
        pGraphicsSelect As IGraphicsContainerSelect, pEnumElement As IEnumElement

        pActiveView = pMap
        pGraphicsContainer = pActiveView.GraphicsContainer
        pGraphicsSelect = pGraphicsContainer
        pEnumElement = pGraphicsSelect.SelectedElements

        pEnumElement.Reset()

        pElement = pEnumElement.Next

        Do Until pElement Is Nothing
            pGeo = pElement.Geometry
            pElement = pEnumElement.Next

        Loop

        pPolygon = pGeo

        'select the graphics by shape/polygon
        pMap.SelectByShape(pPolygon, Nothing, False)

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "SelectbyShape")
    End Sub

    'change layer to editable
    Public Function SetCurrentLayer(ByRef LayerName As String, ByRef SubType As Integer) As ESRI.ArcGIS.Carto.IFeatureLayer
        'sub takes the name of a valid pointlayer and sets the editor toolbar to use that layer

        On Error GoTo ErrHand


        ' Looks up the editor extension by its ProgID and searches the editor's own map, comparing
        ' only top-level layer names exactly, so layers inside groups are not found. The first
        ' name match decides: if the editor reports it editable, it becomes the editor's current
        ' layer with the given subtype and is returned; otherwise a message is shown and Nothing
        ' is returned. With no match the result stays Nothing.
        Dim i As Int16
        Dim pUID As UID, pComp As Object, pEditor As ESRI.ArcGIS.Editor.IEditLayers
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        SetCurrentLayer = Nothing

        pAppROT = New ESRI.ArcGIS.Framework.AppROT

        For i = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(i) Is IMxApplication Then
                pApp = pAppROT.Item(i)
                Exit For
            End If
        Next i

        pDoc = pApp.Document

        pUID = New UID
        pUID.Value = "esriEditor.Editor"
        pComp = pApp.FindExtensionByCLSID(pUID)

        pEditor = pComp
        ' pComp is declared As Object, so Map is resolved late-bound at run time on the editor
        ' extension.
        pMap = pComp.Map
        'cycle through all layers in map to find the layer that matches the name passed in.
        For i = 0 To pMap.LayerCount - 1

            If pMap.Layer(i).Name = LayerName Then
                If pEditor.IsEditable(pMap.Layer(i)) = True Then
                    SetCurrentLayer = pMap.Layer(i)
                    pEditor.SetCurrentLayer(SetCurrentLayer, SubType)
                    Exit For
                Else
                    MsgBox("This layer is not editable")
                    Exit For
                End If

            End If
        Next i

        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "SetCurrentLayer")
    End Function


    ''' <summary>
    ''' Reports whether the text starts with a letter from A to Z or a to z under the default binary
    ''' string comparison; digits, spaces, punctuation and accented letters give False. For example
    ''' "x1" gives True and "7th" gives False. Empty text or Nothing gives False because its length
    ''' is 0.
    ''' </summary>
    Public Function isWord(ByRef strText As String) As Boolean

        isWord = False

        If strText Is System.DBNull.Value.ToString Then Exit Function
        If Len(strText) = 0 Then Exit Function

        If (Mid(strText, 1, 1) >= "A" And Mid(strText, 1, 1) <= "Z") = True Then
            isWord = True
        ElseIf (Mid(strText, 1, 1) >= "a" And Mid(strText, 1, 1) <= "z") = True Then
            isWord = True
        Else
            isWord = False
        End If

    End Function

    ''' <summary>
    ''' Deletes the selected features of the layer named strLayer inside one undoable edit
    ''' operation, then saves and ends the edit session. Nothing is done unless an edit session is
    ''' already running, such as one opened by StartEditing. The layer is sought by exact name at
    ''' top level and one group deep and is made the editor's current layer as soon as it is found.
    ''' For a coverage feature class whose topology exists, no feature is deleted, though the
    ''' operation is still stopped and the session saved.
    ''' </summary>
    Sub DeleteSelectedFeatures(ByRef strLayer As String)

        On Error GoTo err_

        'declare variables
        Dim bUseDeleteSet As Boolean
        Dim bInCoverage As Boolean
        Dim i As Int16
        Dim NumberOfSelectedFeatures As Int16
        Dim pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        Dim pCoverageFeatClass As ESRI.ArcGIS.DataSourcesFile.ICoverageFeatureClass
        Dim pEnumSelFeat As ESRI.ArcGIS.esriSystem.ISet
        Dim pEdit As ESRI.ArcGIS.Editor.IEditLayers
        Dim pEditor As ESRI.ArcGIS.Editor.IEditor
        Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature = Nothing
        Dim pFeatureCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
        Dim pFeatureEdit As ESRI.ArcGIS.Geodatabase.IFeatureEdit
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pUID As ESRI.ArcGIS.esriSystem.IUID = New ESRI.ArcGIS.esriSystem.UID
        Dim pInvalidArea As ESRI.ArcGIS.Geodatabase.IInvalidArea
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pSS As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pTempLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pUID2 As ESRI.ArcGIS.esriSystem.IUID = New ESRI.ArcGIS.esriSystem.UID

        pApp = singletonSBAS.App

        'get editor
        pUID.Value = "esriEditor.Editor"
        pEditor = pApp.FindExtensionByCLSID(pUID)

        'verify edit state
        If pEditor.EditState <> esriEditState.esriStateEditing Then Exit Sub

        pEdit = pEditor

        'create invalid area object for redrawing
        pInvalidArea = New InvalidArea
        ' The invalid area is tied to the editor's display so that each feature added below marks
        ' its extent on that display.
        pInvalidArea.Display = pEditor.Display


        'start edit operation for undo/redo
        pEditor.StartOperation()

        bUseDeleteSet = True

        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        'for each layer in the map
        For i = 0 To pMap.LayerCount - 1
            'determine if the layer isgroup or feature

            If TypeOf pMap.Layer(i) Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pMap.Layer(i)
                pCompLayer = pGroupLayer

                ' Exit For inside this loop leaves only the group's children, so the outer scan
                ' goes on and a later layer with the same name replaces the match; the top-level
                ' branch's Exit For ends the whole scan.
                For j As Int16 = 0 To pCompLayer.Count - 1
                    pTempLayer = pCompLayer.Layer(j)

                    'is this the layer named strLayer?
                    If pTempLayer.Name = strLayer Then
                        pLayer = pTempLayer
                        pFeatLayer = pLayer
                        pEdit.SetCurrentLayer(DirectCast(pTempLayer, ESRI.ArcGIS.Carto.IFeatureLayer), 0)
                        Exit For
                    End If
                Next

            Else
                'is this the layer named strLayer?
                If pMap.Layer(i).Name = strLayer Then
                    pLayer = pMap.Layer(i)
                    pFeatLayer = pLayer
                    pEdit.SetCurrentLayer(DirectCast(pLayer, ESRI.ArcGIS.Carto.IFeatureLayer), 0)
                    Exit For
                End If
            End If

        Next

        'is the layer editable?
        If pEdit.IsEditable(pFeatLayer) = True Then

            'does the feature have any selected features?
            pFeatSel = pFeatLayer
            ' The selection set holds the features currently selected in this layer; a count of
            ' zero skips the deletion but still stops the operation and saves the session.
            pSS = pFeatSel.SelectionSet

            If (pSS.Count <> 0) Then

                If TypeOf pFeatLayer.FeatureClass Is ESRI.ArcGIS.DataSourcesFile.ICoverageFeatureClass Then

                    pCoverageFeatClass = pFeatLayer.FeatureClass

                    If pCoverageFeatClass.Topology = esriFeatureClassTopology.esriFCTExists Then
                        bInCoverage = True
                    End If

                End If


                'determine if we can use deleteset (non-coverages)
                If bInCoverage = False Then

                    'create enum
                    pEnumSelFeat = New ESRI.ArcGIS.esriSystem.SetClass

                    'open a cursor on the selection
                    pSS.Search(Nothing, False, pFeatureCursor)

                    'add features to enumerator
                    pFeature = pFeatureCursor.NextFeature
                    ' Each selected feature is added to a set so that DeleteSet can remove them
                    ' together. NumberOfSelectedFeatures is an Int16, so more than 32767 selected
                    ' features overflow it and send control to the handler.
                    Do Until pFeature Is Nothing
                        'refresh around feature
                        pInvalidArea.Add(pFeature)

                        pEnumSelFeat.Add(pFeature)

                        NumberOfSelectedFeatures = NumberOfSelectedFeatures + 1

                        pFeature = pFeatureCursor.NextFeature

                    Loop


                    'reset enum
                    pEnumSelFeat.Reset()

                    'process features in enumerator for delete (for non-shapefile data)
                    pFeatureEdit = pEnumSelFeat.Next

                    Do Until pFeatureEdit Is Nothing
                        'delete features
                        pFeatureEdit.DeleteSet(pEnumSelFeat)
                        pFeatureEdit = pEnumSelFeat.Next

                    Loop


                End If
            End If


        End If

        'stop edit operation for undo/redo
        pEditor.StopOperation("Delete")

        'stop editing
        pEditor.StopEditing(True)

        ' The cursor is flushed and released only after the edit session has been stopped and
        ' saved.
        pFeatureCursor.Flush()   'release cursor lock
        pFeatureCursor = Nothing

        pDoc.ActivatedView.Refresh()

        Exit Sub

err_:
        'handle no selection
        If Err.Number = -2147467259 Then Resume Next


        Call WriteErrorMsg(Err.Number, Err.Description, "DeleteSelectedFeatures")

    End Sub

    ''' <summary>
    ''' Opens an edit session on the workspace that holds the layer's feature class, unless a
    ''' session is already running, in which case nothing changes, even if that session is on
    ''' another workspace. The layer must be a feature layer: DirectCast of any other kind fails and
    ''' goes to the handler. The handler shows a fixed message box for one specific COM error code
    ''' and logs every other error.
    ''' </summary>
    Public Sub StartEditing(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer)

        On Error GoTo ErrHand

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = singletonSBAS.App
        Dim pDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap

        Dim pUID As UID, pEditor As ESRI.ArcGIS.Editor.IEditor
        pUID = New UID
        pUID.Value = "esriEditor.Editor"
        pEditor = pApp.FindExtensionByCLSID(pUID)

        If pEditor.EditState = esriEditState.esriStateEditing Then
            Exit Sub
        Else
            Dim pLayerDataset As IDataset
            Dim featureLayer As IFeatureLayer = DirectCast(pLayer, IFeatureLayer)
            pLayerDataset = featureLayer.FeatureClass
            pEditor.StartEditing(pLayerDataset.Workspace)
            Exit Sub
        End If


ErrHand:
        Select Case Err.Number
            Case -2147220987
                MsgBox("Error starting edit session.  Process cannot continue.", MsgBoxStyle.Critical, "Start Edit - ERROR")
            Case Else
                Call WriteErrorMsg(Err.Number, Err.Description, "StartEditing")


        End Select

    End Sub

    ''' <summary>
    ''' Ends the current edit session and saves its edits, because True is passed as the save flag;
    ''' edits cannot be discarded through this routine.
    ''' </summary>
    Public Sub StopEditing()

        On Error GoTo ErrHand

        Dim pEditor As ESRI.ArcGIS.Editor.IEditor
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = New UID
        pUID.Value = "esriEditor.Editor"

        pEditor = singletonSBAS.App.FindExtensionByCLSID(pUID)
        pEditor.StopEditing(True)

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "StopEditing")
    End Sub

    ''' <summary>
    ''' Runs a built-in command looked up by its fixed UID in the document's command bars, taking
    ''' the application from the singleton rather than from the running-object table.
    ''' </summary>
    Public Sub ClearSelection()

        On Error GoTo ErrHand

        Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem
        Dim pUid As ESRI.ArcGIS.esriSystem.IUID = New UID

        pApp = singletonSBAS.App
        pUid.Value = "{37C833F3-DBFD-11D1-AA7E-00C04FA37860}"
        pCmdItem = pApp.Document.CommandBars.Find(pUid)
        pCmdItem.Execute()

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "ClearSelection")
    End Sub

    ''' <summary>
    ''' Uses the Visual Basic Dir function, where a non-empty result means a match. With Directory
    ''' False or omitted only ordinary files match; with True folders match as well. Because Dir
    ''' accepts wildcards, a pattern such as "C:\data\*.shp" gives True when any shapefile is there.
    ''' An empty path gives False without calling Dir.
    ''' </summary>
    Public Function File_Exists(ByVal PathName As String, Optional ByRef Directory As Boolean = False) As Boolean
        On Error GoTo ErrorHandler

        If PathName = "" Then
            Return False
        ElseIf IsNothing(Directory) = True Or Directory = False Then
            Return Dir(PathName, FileAttribute.Normal) <> ""
        Else
            Return Dir(PathName, FileAttribute.Directory) <> ""
        End If

ErrorHandler:
        'If the error is 52 (Bad file name), then there are no wildcards,
        'and the return value is false

        If Err.Number = 52 Then Return False

        ' After any other error is logged, the function falls through to its default result,
        ' False.
        Call WriteErrorMsg(Err.Number, Err.Description, "File_Exists")
    End Function

    ''' <summary>
    ''' Removes a feature layer from the first ArcMap instance's focus map, or a standalone table
    ''' from that map's table collection, then refreshes the table of contents. Nothing, or any
    ''' other kind of item, only produces a message box and returns before the refresh.
    ''' </summary>
    Public Sub RemoveSelectedLayer(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer)

        On Error GoTo ErrHand

        Dim i As Int16
        Dim pTable As ESRI.ArcGIS.Carto.IStandaloneTable, pTableColl As ESRI.ArcGIS.Carto.IStandaloneTableCollection
        Dim pActiveView As ESRI.ArcGIS.Carto.IActiveView
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pLayer2 As ESRI.ArcGIS.Carto.ILayer

        pAppROT = New ESRI.ArcGIS.Framework.AppROT

        For i = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(i) Is IMxApplication Then
                pApp = pAppROT.Item(i)
                Exit For
            End If
        Next i

        pDoc = pApp.Document

        pMap = pDoc.FocusMap
        pLayer2 = pLayer
        If pLayer2 Is Nothing Then
            MsgBox("No Feature layer or table selected")
            Exit Sub
        Else
            'delete layer if it is a layer
            If TypeOf pLayer2 Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                pMap.DeleteLayer(pLayer)
                pActiveView = pMap
                pActiveView.Refresh()
            ElseIf TypeOf pLayer2 Is ESRI.ArcGIS.Carto.IStandaloneTable Then  'delete layer if this is a table
                pTable = pLayer
                pTableColl = pMap
                pTableColl.RemoveStandaloneTable(pTable)
            Else
                MsgBox("Selected item is not a table or layer")
                Exit Sub
            End If

        End If

        pDoc.UpdateContents()

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "RemoveSelectedLayer")
    End Sub

    '#####################################################################################

    Public Function SetLayerbyName(ByRef strName As String) As ESRI.ArcGIS.Carto.ILayer

        ' Returns a layer whose exact, untrimmed name equals strName, checking non-group top-level
        ' layers and the direct children of groups. The scan does not stop at a hit, so the last
        ' match in map order wins: if a top-level layer and a child of a later group are both
        ' named "Cells", the child is returned. Group names are never compared, and with no match
        ' the result is Nothing.
        On Error GoTo ErrHand

        Dim j As Int16, k As Int16
        Dim pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer, pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = singletonSBAS.Doc
        Dim pMap = pDoc.FocusMap
        Dim pTempLayer As ESRI.ArcGIS.Carto.ILayer
        For j = 0 To pMap.LayerCount - 1
            If TypeOf pMap.Layer(j) Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pMap.Layer(j)
                pCompLayer = pGroupLayer
                For k = 0 To pCompLayer.Count() - 1
                    pTempLayer = pCompLayer.Layer(k)
                    If pTempLayer.Name = strName Then
                        SetLayerbyName = pTempLayer
                    End If
                Next
            Else
                If pMap.Layer(j).Name = strName Then
                    SetLayerbyName = pMap.Layer(j)
                End If
            End If
        Next j

        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "SetLayerbyName")
    End Function

    Public Function GetLayerIDByName(ByRef strName As String) As Int16
        'get the combobox index of the layer with the same name as strLayerName

        On Error GoTo ErrHand

        ' Returns the top-level position j of the match; for a child of a group it is the group's
        ' own position, so a match inside the group at position 2 gives 2. As in SetLayerbyName,
        ' the last match wins. With no match the result is 0, the same as a match at the first
        ' position.
        Dim j As Int16, k As Int16
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = singletonSBAS.Doc
        Dim pMap = pDoc.FocusMap
        Dim pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer, pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pTempLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer

        For j = 0 To pMap.LayerCount() - 1
            pLayer = pMap.Layer(j)
            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pLayer
                pCompLayer = pGroupLayer
                For k = 0 To pCompLayer.Count() - 1
                    pTempLayer = pCompLayer.Layer(k)
                    If pTempLayer.Name = strName Then
                        GetLayerIDByName = j
                    End If
                Next
            Else
                If pLayer.Name = strName Then
                    GetLayerIDByName = j
                End If
            End If
        Next j

        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "GetLayerIDByName")
    End Function


    ''' <summary>
    ''' Encodes where a layer sits by comparing names: a top-level match gives "j" and a group child
    ''' gives "j.k", so the second child of the fourth top-level layer gives "3.1". The first match
    ''' returns at once, and a group's own name is tested before its children. With no match the
    ''' result is Nothing; a Nothing argument fails on pLayer.Name and goes to the handler.
    ''' </summary>
    Public Function GetIDofSelectedLayer(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer) As String

        On Error GoTo ErrHand

        Dim j As Int16, k As Int16
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = singletonSBAS.Doc
        Dim pMap = pDoc.FocusMap
        Dim pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer, pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pTempLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pMapLayer As ESRI.ArcGIS.Carto.ILayer
        For j = 0 To pMap.LayerCount() - 1
            pMapLayer = pMap.Layer(j)
            If pMapLayer.Name = pLayer.Name Then
                Return j.ToString
            Else
                'this layer is not in the combo box.  iterate through the group layers
                If TypeOf pMapLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                    pGroupLayer = pMapLayer
                    pCompLayer = pGroupLayer
                    For k = 0 To pCompLayer.Count() - 1
                        pTempLayer = pCompLayer.Layer(k)
                        If pTempLayer.Name = pLayer.Name Then
                            Return j.ToString & "." & k.ToString
                        End If
                    Next
                End If
            End If

        Next


        'no layer found
        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "GetIDofSelectedLayer")
    End Function

    ''' <summary>
    ''' Runs a built-in command by its fixed UID through the first ArcMap in the running-object
    ''' table; SelectandZoom calls it right after making a new selection.
    ''' </summary>
    Public Sub Zoom2Selection()

        On Error GoTo ErrHand

        Dim pUID As ESRI.ArcGIS.esriSystem.UID
        Dim pCommandItem As ESRI.ArcGIS.Framework.ICommandItem
        pUID = New UID
        pAppROT = New ESRI.ArcGIS.Framework.AppROT
        Dim k As Int16
        For k = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(k) Is IMxApplication Then
                pApp = pAppROT.Item(k)
                Exit For
            End If
        Next k
        pUID.Value = "{AB073B49-DE5E-11D1-AA80-00C04FA37860}"
        pCommandItem = pApp.Document.CommandBars.Find(pUID)
        pCommandItem.Execute()

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "Zoom2Selection")

    End Sub

    ''' <summary>
    ''' Replaces the layer's selection with the features matching pQueryFilter, raises the
    ''' selection-changed notification, redraws the geography phase and then calls Zoom2Selection.
    ''' There is no error trap here, so failures reach the caller. The document comes from a
    ''' running-object table scan; with no ArcMap entry, pApp stays Nothing and reading Document
    ''' fails.
    ''' </summary>
    Public Sub SelectandZoom(ByRef pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter, ByRef pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection)

        Dim k As Int16
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = Nothing
        Dim pAppROT As ESRI.ArcGIS.Framework.AppROT
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer = Nothing
        Dim pMap As ESRI.ArcGIS.Carto.IMap = Nothing

        pAppROT = New ESRI.ArcGIS.Framework.AppROT

        For k = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(k) Is IMxApplication Then
                pApp = pAppROT.Item(k)
                Exit For
            End If
        Next k

        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document

        ' esriSelectionResultNew discards the previous selection rather than adding to it, and
        ' False allows more than one feature to be selected.
        pFeatSel.SelectFeatures(pQueryFilter, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)
        pFeatSel.SelectionChanged()

        pDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
        Zoom2Selection()
    End Sub

    ''' <summary>
    ''' Performs the same selection steps as SelectandZoom but without the zoom; the application
    ''' comes from the singleton and errors go to WriteErrorMsg.
    ''' </summary>
    Public Sub SelectFeature(ByRef pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter, ByRef pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection)

        On Error GoTo ErrHand

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = Nothing
        pApp = singletonSBAS.App
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document

        pFeatSel.SelectFeatures(pQueryFilter, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)
        pFeatSel.SelectionChanged()

        pDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "SelectFeature")

    End Sub

    ''' <summary>
    ''' Executes a built-in command looked up by its fixed UID in the command bars of the first
    ''' ArcMap instance found in the running-object table.
    ''' </summary>
    Public Sub ZoomToExtent()

        On Error GoTo ErrHand

        Dim j As Int16
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = Nothing
        Dim pAppROT As ESRI.ArcGIS.Framework.AppROT
        Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem

        pAppROT = New ESRI.ArcGIS.Framework.AppROT

        For j = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(j) Is IMxApplication Then
                pApp = pAppROT.Item(j)
                Exit For
            End If
        Next j
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pDoc.FocusMap
        Dim pActiveView As ESRI.ArcGIS.Carto.IActiveView = pMap
        Dim pUid As ESRI.ArcGIS.esriSystem.IUID = New UID

        pUid.Value = "{0830FB35-7EE6-11D0-87EC-080009EC732A}"

        pCmdItem = pApp.Document.CommandBars.Find(pUid)
        pCmdItem.Execute()

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "ZoomtoExtent")
    End Sub

    ''' <summary>
    ''' Sets the visible extent to the area of interest of the top-level layer at index 0, whatever
    ''' kind of layer it is, and then redraws the whole view.
    ''' </summary>
    Public Sub ZoomToLayer()

        On Error GoTo ErrHand

        Dim pMap As ESRI.ArcGIS.Carto.IMap = singletonSBAS.Map

        Dim pActiveView As ESRI.ArcGIS.Carto.IActiveView = pMap

        If pMap.Layer(0) Is Nothing = True Then Exit Sub

        pActiveView.Extent = pMap.Layer(0).AreaOfInterest


        pActiveView.Refresh()

        Exit Sub

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "ZoomtoLayer")
    End Sub

    ''' <summary>
    ''' Finds a layer that Check_IsCellLayer accepts, passing positions the same way as
    ''' SetSelectableSBASLayers. A top-level hit is returned at once. A hit inside a group sets the
    ''' result but ends only that group's loop, so the scan goes on and a later hit, in a group or
    ''' at top level, replaces it. With no hit the result is Nothing.
    ''' </summary>
    Public Function GetSBASCellLayer() As ESRI.ArcGIS.Carto.ILayer

        On Error GoTo ErrHand

        Dim j As Int16, k As Int16
        Dim pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer, pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pTempLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pSubLayer As ESRI.ArcGIS.Carto.ILayer = Nothing
        Dim pMap = singletonSBAS.Map

        For j = 0 To pMap.LayerCount - 1
            pTempLayer = pMap.Layer(j)
            If TypeOf pTempLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pTempLayer
                pCompLayer = pGroupLayer
                For k = 0 To pCompLayer.Count - 1
                    pSubLayer = pCompLayer.Layer(k)
                    If Check_IsCellLayer(j, True, k) Then
                        GetSBASCellLayer = pSubLayer
                        Exit For
                    End If
                Next
            Else
                If Check_IsCellLayer(j, False, Nothing) Then
                    Return pMap.Layer(j)
                End If
            End If
        Next
        Exit Function

ErrHand:
        Call WriteErrorMsg(Err.Number, Err.Description, "GetSBASCellLayet")

    End Function

    ''' <summary>
    ''' Opens a shapefile through name objects rather than an open workspace: a WorkspaceName with
    ''' the shapefile factory ProgID points at folder strPath, and a FeatureClassName within it
    ''' names strFC; DeleteExistingShapefile strips ".shp" before calling. A class whose shape type
    ''' is the null geometry type gives Nothing, and any failure, including a missing folder or
    ''' file, is logged and also gives Nothing.
    ''' </summary>
    Public Function OpenFeatureClass(ByRef strPath As String, ByRef strFC As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        On Error GoTo err_
        Dim pName As ESRI.ArcGIS.esriSystem.IName
        Dim pWsName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        Dim pDsName As ESRI.ArcGIS.Geodatabase.IDatasetName
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        'create workspace name object
        pWsName = New ESRI.ArcGIS.Geodatabase.WorkspaceName
        pWsName.PathName = strPath
        pWsName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory"

        'create dataset object
        pDsName = New ESRI.ArcGIS.Geodatabase.FeatureClassName
        pDsName.Name = strFC
        pDsName.WorkspaceName = pWsName

        'open file layer
        pName = pDsName
        ' IName.Open resolves the name object into the live feature class; this is the step that
        ' fails when the folder or shapefile cannot be found.
        pFeatClass = pName.Open
        'verify that we have a feature class with shapes
        If pFeatClass.ShapeType = esriGeometryType.esriGeometryNull Then
            Exit Function
        End If

        OpenFeatureClass = pFeatClass

        'release object
        pName = Nothing

        Exit Function

err_:
        'release object
        pName = Nothing
        pFeatClass = Nothing

        Call WriteErrorMsg(Err.Number, Err.Description, "OpenFeatureClass")

    End Function

    Public Sub DeleteExistingShapefile(ByVal sShapePath As String, ByVal sShapeName As String)
        ' Deletes the named shapefile if it exists. A trailing backslash and the .shp
        ' extension are stripped first; for example, "data\" with "roads.shp" becomes folder
        ' "data" and name "roads". Opening the workspace first sends a folder that cannot be
        ' opened to the message-box handler.
        On Error GoTo ErrHandler
        'This sub deletes an existing shapefile

        'create objects
        Dim pNewFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pShapeWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pWorkspacefact As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset

        'lop off "\" if present in shape path
        If Right(sShapePath, 1) = "\" Then sShapePath = Left(sShapePath, Len(sShapePath) - 1)

        'deal with shp extension, delete if present on sShapeName
        If Right(sShapeName, 4) = ".shp" Then sShapeName = Left(sShapeName, Len(sShapeName) - 4)

        'create shapefile workspace
        pWorkspacefact = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
        'open shapefile workspace
        pShapeWorkspace = pWorkspacefact.OpenFromFile(sShapePath, 0)

        'verify file doesn't already exist
        pNewFClass = OpenFeatureClass(sShapePath, sShapeName)
        ' OpenFeatureClass returns Nothing for a missing shapefile, so nothing is deleted. A missing
        ' file is also logged through WriteErrorMsg in that call.
        pDataset = pNewFClass
        ' A Nothing dataset means there is no existing shapefile to remove; when one exists but
        ' CanDelete is False, the user is told and the routine exits.
        If Not pDataset Is Nothing Then
            If pDataset.CanDelete Then
                pDataset.Delete()
            Else
                MsgBox("Cannot overwrite file")
                Exit Sub
            End If
        End If

        'release objects
        pShapeWorkspace = Nothing
        pWorkspacefact = Nothing

        Exit Sub

ErrHandler:
        ' Any error in this routine, including a folder that cannot be opened, is shown in a
        ' message box with its number and description instead of being passed to WriteErrorMsg,
        ' and the routine ends.
        MsgBox("Error deleting existing shapefile.  Please contact application developer." & vbNewLine & Err.Number & ": " & Err.Description, MsgBoxStyle.Critical, "Error Deleting File")
        Exit Sub

    End Sub

End Module
