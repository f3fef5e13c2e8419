Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Module modCheckValues

    Private pAppROT As ESRI.ArcGIS.Framework.AppROT
    Private pApp As ESRI.ArcGIS.Framework.IApplication
    Private pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private pMap As IMap
    ''' <summary>
    ''' pLayer, pFeatLayer and pFeatClass are shared by every check in this module and overwritten
    ''' on each call, so a caller must not rely on them across calls.
    ''' </summary>
    Private pLayer As ILayer
    Private strLayer As String
    Private pFeature As IFeature
    Private pFeatLayer As IFeatureLayer
    Private pFeatClass As IFeatureClass
    Private pFeatSelection As IFeatureSelection
    Private pSelectionSet As ISelectionSet
    Private pRow As IRow
    Private pFields As IFields
    Private pField As IField
    Private pCursor As ICursor
    Private pFeatureCur As IFeatureCursor
    Private pTable As ITable
    Private status As Boolean
    Private result As Short
    Private i As Short
    Private f As Short

    'make the form a singleton, just an instance of the form
    '   is created the very first time it is referenced.
    Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()

    'Over all Goal of this module is to check the data used

    ' ComName    : Check_FluxIntersectsMacro
    ' Abstract   : Returns the macro mode feature if the macro feature is selected by the user
    ' Inputs     : pFluxFeature  ----- IFeature
    ' Outputs    : Ifeature of the macro feature
    Function Check_FluxIntersectsMacro(ByRef pFluxFeature As IFeature) As IFeature


        On Error GoTo ErrorHandler

        'Returns the macro mode feature if the macro feature is selected by the user

        Dim pMacroFeature As IFeature = Nothing
        Dim j As Short
        Dim iLayerIndex As Short

        ' A flux shape that is not a curve raises a type mismatch here, which is logged and
        ' returns Nothing.
        Dim pCurveSegment As ICurve = pFluxFeature.Shape

        ' Core functions and tools - these are not kept with the form, they only apply to an individual object
        Dim pFeatTempClass As IFeatureClass

        Dim pFromPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
        pFromPoint.X = pCurveSegment.FromPoint.X
        pFromPoint.Y = pCurveSegment.FromPoint.Y

        Dim pFromPtRO As IRelationalOperator, pToPtRO As IRelationalOperator, pInsideRO As IRelationalOperator
        pFromPtRO = pFromPoint

        Dim pToPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
        pToPoint.X = pCurveSegment.ToPoint.X
        pToPoint.Y = pCurveSegment.ToPoint.Y
        pToPtRO = pToPoint

        pMap = GetpMap()

        ' Entity variables
        Dim strCellID As String

        Dim strSBASAltID As String   ' this label is from the SBAS model, so we'll recored
        Dim pSBASCell As SBAS2001.Cell


        ' special ESRI type variables
        Dim nextLayer As ILayer
        Dim pGroupLayer As IGroupLayer
        Dim pFLayer As IFeatureLayer
        Dim pCompLayer As ICompositeLayer
        Dim m As Integer

        For m = 0 To pMap.LayerCount - 1 ' for each layer in the list
            ' The check functions take the layer index ByRef as Short, so the Integer loop index
            ' is copied into a Short.
            iLayerIndex = CShort(m)
            pLayer = pMap.Layer(m)

            If TypeOf pLayer Is IGroupLayer Then

                pGroupLayer = pLayer
                pCompLayer = pGroupLayer
                For j = 0 To CShort(pCompLayer.Count - 1)

                    nextLayer = pCompLayer.Layer(j)
                    ' Check_IsCellLayer overwrites the module-level pLayer, so the sublayer is
                    ' taken from nextLayer, read before the call.
                    If Check_IsCellLayer(iLayerIndex, True, j) = True Then ' check if it is a cell Layer

                        pFLayer = nextLayer
                        pFeatTempClass = pFLayer.FeatureClass

                        ' Cells that intersect the flux line are only candidates; the parent-cell
                        ' and endpoint tests below decide.
                        pFeatureCur = SpatialQuery(pFeatTempClass, pFluxFeature.Shape, esriSpatialRelEnum.esriSpatialRelIntersects, "")

                        pMacroFeature = pFeatureCur.NextFeature
                        While Not pMacroFeature Is Nothing
                            pInsideRO = pMacroFeature.Shape

                            strCellID = CStr(pMacroFeature.Value(pFeatureCur.FindField(singletonSBAS.IDFld)))
                            strSBASAltID = CStr(pMacroFeature.Value(pFeatureCur.FindField(singletonSBAS.AltIDFld)))

                            Dim pSBASAlt As SBAS2001.Alternative
                            pSBASAlt = singletonSBAS.SBAS.GetAlternative(strSBASAltID)

                            pSBASCell = If(pSBASAlt Is Nothing, Nothing, pSBASAlt.GetCell(strCellID))
                            If Not pSBASCell Is Nothing AndAlso pSBASCell.IsParentCell Then

                                ' A parent cell is returned only if the flux line starts or ends
                                ' inside it; a line that merely crosses the cell is skipped even
                                ' though the spatial query matched it.
                                If (pFromPtRO.Within(pInsideRO) Or pToPtRO.Within(pInsideRO)) Then
                                    Return pMacroFeature
                                End If
                            End If
                            pMacroFeature = pFeatureCur.NextFeature
                        End While
                    End If


                Next
            Else

                If Check_IsCellLayer(iLayerIndex, False, 0) = True Then ' check if it is a cell Layer

                    ' The layer is fetched again because Check_IsCellLayer has overwritten the
                    ' module-level pLayer.
                    pFLayer = pMap.Layer(iLayerIndex)
                    pFeatTempClass = pFLayer.FeatureClass

                    pFeatureCur = SpatialQuery(pFeatTempClass, pFluxFeature.Shape, esriSpatialRelEnum.esriSpatialRelIntersects, "")

                    pMacroFeature = pFeatureCur.NextFeature
                    While Not pMacroFeature Is Nothing
                        pInsideRO = pMacroFeature.Shape

                        strCellID = CStr(pMacroFeature.Value(pFeatureCur.FindField(singletonSBAS.IDFld)))
                        strSBASAltID = CStr(pMacroFeature.Value(pFeatureCur.FindField(singletonSBAS.AltIDFld)))

                        Dim pSBASAlt As SBAS2001.Alternative
                        pSBASAlt = singletonSBAS.SBAS.GetAlternative(strSBASAltID)

                        pSBASCell = If(pSBASAlt Is Nothing, Nothing, pSBASAlt.GetCell(strCellID))
                        If Not pSBASCell Is Nothing AndAlso pSBASCell.IsParentCell Then
                            If (pFromPtRO.Within(pInsideRO) Or pToPtRO.Within(pInsideRO)) Then
                                Return pMacroFeature
                            End If
                        End If
                        pMacroFeature = pFeatureCur.NextFeature
                    End While
                End If
            End If
        Next

        ' Reached only when nothing matched; pMacroFeature is then Nothing, either from the start
        ' or because the cursor ran out.
        Return pMacroFeature

ErrorHandler:
        ' Error 91 ends the whole search with Nothing and no message.
        If Err.Number = 91 Then
            Exit Function
        Else
            WriteErrorMsg(CStr(Err.Number), Err.Description, "Check_FluxIntersectsMacro")
            Exit Function
        End If
    End Function


    ' ComName    : Check_IsRasterLayer
    ' Abstract   : Determines if the layer is a raster layer
    ' Inputs     : Layer ID as a short
    ' Outputs    : Booleen
    Function Check_IsRasterLayer(ByRef layerid As Short, ByRef bolGrouplayer As Boolean, Optional ByRef iSublayerid As Short = 0) As Boolean
        On Error GoTo ErrorHandler
        'Determines if the layer is a raster layer

        ' Core functions and tools - these are not kept with the form, they only apply to an individual object
        ' Entity variables
        Dim pCompLayer As ICompositeLayer
        Dim nextLayer As ILayer


        pMap = GetpMap()
        pLayer = pMap.Layer(layerid)

        ' For a group layer, layerid is the group's index and iSublayerid the index of the child
        ' inside it.
        If bolGrouplayer Then
            pCompLayer = pLayer
            nextLayer = pCompLayer.Layer(iSublayerid)
            pLayer = nextLayer
        End If

        ' Raster catalog layers count as raster too.
        If (TypeOf pLayer Is IRasterLayer) Or (TypeOf pLayer Is IRasterCatalogLayer) Or (TypeOf pLayer Is IRasterDataset) Then
            Check_IsRasterLayer = True
        Else
            Check_IsRasterLayer = False
        End If


ExitModule: Exit Function

ErrorHandler:
        ' After an error the function returns its default, False.
        WriteErrorMsg(CStr(Err.Number), Err.Description, "Check_IsRasterLayer")
        GoTo ExitModule
    End Function


    ' ComName    : Check_IsMacroBudget
    ' Abstract   : Checks if the featureclass is a Macro Mode Shape
    ' Inputs     : pFeatClass --- IFeatureClass
    ' Called By  : frmAddCells.cmbBudget_SelectedIndexChanged
    Function Check_IsMacroBudget(ByRef pFeatClass As IFeatureClass, ByVal CheckState As Integer) As Boolean

        On Error GoTo ErrorHandler

        Dim pCell As SBAS2001.Cell
        Dim pSBASAlt As SBAS2001.Alternative

        Dim strAliasName As String = pFeatClass.AliasName

        'Create a feature cursor
        Dim pFeatureCur As IFeatureCursor
        ' The cursor is non-recycling because every feature is visited and its values read.
        pFeatureCur = pFeatClass.Search(Nothing, False)

        ' set the cell feature
        Dim pFeature As IFeature
        pFeature = pFeatureCur.NextFeature

        'check to see if the shape is null
        If Not pFeature Is Nothing AndAlso pFeature.Shape Is Nothing Then
            MsgBox(pFeatClass.AliasName & " seems to be corrupted.  Please repair using the ArcToolbox and try again.", MsgBoxStyle.Critical, "Corrupt SBAS Shape")
            Return False
        End If

        Dim iNum As Short
        'Check to see if there are parent cells inside
        While Not pFeature Is Nothing
            ' The alternative is looked up for every feature, before the polygon and ID tests.
            pSBASAlt = singletonSBAS.SBAS.GetAlternative(CStr(pFeature.Value(pFeatureCur.FindField(singletonSBAS.AltIDFld))))
            If Not pFeature.Shape Is Nothing AndAlso pFeature.Shape.GeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then
                If Not String.IsNullOrEmpty(CStr(pFeature.Value(pFeatureCur.FindField(singletonSBAS.IDFld)))) Then
                    pCell = pSBASAlt.GetCell(CStr(pFeature.Value(pFeatureCur.FindField(singletonSBAS.IDFld))))
                    ' A cell ID with no matching model cell is skipped instead of failing.
                    If pCell Is Nothing Then
                        'nothing to do here.
                    Else
                        If pCell.IsParentCell Then
                            iNum = iNum + 1

                        End If
                    End If
                End If
            End If

            pFeature = pFeatureCur.NextFeature
        End While

        If iNum > 0 Then
            Return True
        Else
            ' CheckState 1 accepts the feature class even when it holds no parent cells.
            If CheckState = 1 Then
                Return True
            Else
                Return False
            End If

        End If

ExitModule: Exit Function

ErrorHandler:
        WriteErrorMsg(CStr(Err.Number), Err.Description, "Check_IsMacroBudget")
        GoTo ExitModule

    End Function

    ' ComName    : Check_StandAloneShape
    ' Abstract   : Checks to see if the featureclass is not linked to a model.
    '             This could occur in 2 scenarios:
    '             1.  Macro or Flux layers added to the map in LoadSBASCommand prior to the forst model being viewed.
    '               This condition is not possible since the LoadSBASCommand clears the map of all layers.
    '             2.  When an analyst delets a model, the Macro and Flux layers still exist but are dettached from the
    '               deleted model.
    '             When a featureclass is returned in the Manage tab a watershed selection is made.
    ' Inputs     : pFeatClass --- IFeatureClass
    ' Outputs    : Boolean
    ' Called By  : modSBASEdit.EditCell
    Function Check_StandAloneShape(ByRef pFeatClass As IFeatureClass) As Boolean
        On Error GoTo ErrorHandler

        pFields = pFeatClass.Fields


        'Check for the removal and placement fields to see if this is simple box.
        Dim J As Integer

        For J = 0 To pFields.FieldCount - 1
            pField = pFields.Field(J)
            ' The field names are loaded lazily the first time they are found empty.
            If singletonSBAS.RemoveFld = "" Or singletonSBAS.PlacementFld = "" Then
                singletonSBAS.InitDefaultFeatureClassAttributes()
            End If
            ' The first matching field decides; a class with no fields is never assigned and
            ' returns False.
            If UCase(pField.AliasName) = singletonSBAS.RemoveFld Or UCase(pField.AliasName) = singletonSBAS.PlacementFld Then
                Return False
            Else : Check_StandAloneShape = True
            End If
        Next

ExitModule: Exit Function
ErrorHandler:
        WriteErrorMsg(CStr(Err.Number), Err.Description, "Check_StandAloneShape")
        GoTo ExitModule
    End Function

    ' ComName    : Check_IsSBASLayer
    ' Abstract   : Checks to see if the layer is an SBAS layer
    ' Inputs     : layer ID and booleen to tell if it is a GroupLayer
    ' Outputs    : Boolean
    Function Check_IsSBASLayer(ByRef layerid As Short, ByRef bolGrouplayer As Boolean, Optional ByRef iSublayerid As Short = 0) As Boolean
        On Error GoTo ErrorHandler


        ' Core functions and tools - these are not kept with the form, they only apply to an individual object
        ' Entity variables
        Dim pCompLayer As ICompositeLayer
        Dim nextLayer As ILayer
        Dim bolIsSBAS As Boolean

        pLayer = singletonSBAS.Map.Layer(layerid)
        If (pLayer Is Nothing) Then Return False

        If bolGrouplayer Then
            pCompLayer = pLayer
            nextLayer = pCompLayer.Layer(iSublayerid)
            pLayer = nextLayer
        End If

        ' A Nothing sublayer also fails this test and returns False.
        If Not TypeOf pLayer Is IFeatureLayer Then Return False
        If TypeOf pLayer Is IRasterLayer Then Return False

        pFeatLayer = pLayer
        pFeatClass = pFeatLayer.FeatureClass

        Dim pFeatCur As IFeatureCursor
        pFeatCur = pFeatClass.Search(Nothing, True)

        Dim pFeature As IFeature
        ' Only the first feature is read, so a recycling cursor is enough here; an empty feature
        ' class leaves pFeature Nothing and goes to the error handler.
        pFeature = pFeatCur.NextFeature

        'check to see if it is just a random featureclass with no cell information
        'then this is not an SBAS layer.
        If pFeature.Shape Is Nothing Then
            Return False
        Else
            pFields = pFeatClass.Fields

            Dim J As Integer

            'Is a Cell only shapes will have a cell ID
            For J = 0 To pFields.FieldCount - 1
                pField = pFields.Field(J)
                If singletonSBAS.AltIDFld = "" Then
                    singletonSBAS.InitDefaultFeatureClassAttributes()
                End If
                ' The alias is upper-cased before the compare, so AltIDFld must be upper case to
                ' match.
                If UCase(pField.AliasName) = singletonSBAS.AltIDFld Then
                    bolIsSBAS = True
                    ' Debug.Print is compiled only into debug builds.
                    Debug.Print(pLayer.Name)
                    Exit For
                Else : bolIsSBAS = False
                End If
            Next
        End If


        Return bolIsSBAS

ErrorHandler:
        ' Any failure, including an empty feature class or a bad sublayer index, reads as "not a
        ' model layer" without logging.
        Return False
    End Function

    Public Function GetSBASLayerType(ByRef layerid As Short, ByRef bolGrouplayer As Boolean, Optional ByRef iSublayerid As Short = 0) As String

        On Error GoTo ErrorHandler

        If Check_IsCellLayer(layerid, bolGrouplayer, iSublayerid) Then Return "cell"
        If Check_IsFluxLayer(layerid, bolGrouplayer, iSublayerid) Then Return "flux"
        Return "other"

ErrorHandler:
        ' The cell and flux checks catch their own errors, so this handler is rarely reached; when
        ' it is, Nothing is returned instead of "other".
        WriteErrorMsg(CStr(Err.Number), Err.Description, "GetSBASLayerType")
    End Function

    ' ComName    : Check_IsCellLayer
    ' Abstract   : Checs to see if the layer is a cell
    ' Inputs     : layer ID and booleen to tell if it is a GroupLayer
    ' Outputs    : Boolean
    ' Calls      : Check_IsSBASLayer
    Public Function Check_IsCellLayer(ByRef layerid As Short, _
                                      ByRef bolGrouplayer As Boolean, _
                                      Optional ByRef iSublayerid As Short = 0) As Boolean

        On Error GoTo ErrorRoutine

        ' Core functions and tools - these are not kept with the form, they only apply to an individual object

        pLayer = singletonSBAS.Map.Layer(layerid)


        If bolGrouplayer Then
            Dim pCompLayer As ICompositeLayer = pLayer
            Dim nextLayer As ILayer = pCompLayer.Layer(iSublayerid)
            pLayer = nextLayer
            If Not Check_IsSBASLayer(layerid, True, iSublayerid) Then Return False
        Else
            If Not Check_IsSBASLayer(layerid, False, 0) Then Return False
        End If

        ' pLayer was last set by Check_IsSBASLayer, which resolves the same layer or sublayer from
        ' singletonSBAS.Map.
        pFeatLayer = pLayer
        pFeatClass = pFeatLayer.FeatureClass

        If pFeatClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then Return True Else Return False
ErrorRoutine:
        ' Error 13 is a type mismatch, such as a layer that cannot be cast to a composite or
        ' feature layer; it means "not a cell layer" and is not logged. Other errors are logged
        ' and return False.
        If Err.Number = 13 Then Return False
        WriteErrorMsg(CStr(Err.Number), Err.Description, "Check_IsCellLayer")
    End Function

    ' ComName    : Check_IsFluxLayer
    ' Abstract   : Checs to see if the layer is a flux
    ' Inputs     : layer ID and booleen to tell if it is a GroupLayer
    ' Outputs    : Boolean
    ' Calls      : GetpMap
    Function Check_IsFluxLayer(ByRef layerid As Short, ByRef bolGrouplayer As Boolean, Optional ByRef iSublayerid As Short = 0) As Boolean
        On Error GoTo ErrorHandler

        ' Core functions and tools - these are not kept with the form, they only apply to an individual object
        ' Entity variables
        Dim pCompLayer As ICompositeLayer
        Dim nextLayer As ILayer

        pMap = GetpMap()
        pLayer = pMap.Layer(layerid)


        If bolGrouplayer Then
            pCompLayer = pLayer
            nextLayer = pCompLayer.Layer(iSublayerid)
            pLayer = nextLayer
            If Check_IsSBASLayer(layerid, True, iSublayerid) = False Then
                Return False
            End If
        Else
            If Check_IsSBASLayer(layerid, False) = False Then
                Return False
            End If
        End If

        ' pLayer here is the layer left by Check_IsSBASLayer, which resolves the same indices from
        ' singletonSBAS.Map; the layer resolved above from GetpMap is replaced.
        pFeatLayer = pLayer
        pFeatClass = pFeatLayer.FeatureClass

        ' Flux layers are told from cell layers only by shape type: polylines are flux, polygons
        ' are cells.
        If pFeatClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
            Check_IsFluxLayer = True
        Else
            Check_IsFluxLayer = False
        End If


ExitModule: Exit Function

ErrorHandler:
        ' A type mismatch means "not a flux layer" and is not logged; every error path returns
        ' False.
        If Err.Number = 13 Then
            Return False
        Else
            WriteErrorMsg(CStr(Err.Number), Err.Description, "Check_IsFluxLayer")
            Return False
        End If

    End Function


End Module
