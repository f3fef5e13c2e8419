Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports System.IO

''' <summary>
''' Builds shapefile layers from selected map graphics, using the map and field names held by the
''' shared frmSingletonSBAS instance.
''' </summary>
Module modCreateBlankShape

    ''' <summary>
    ''' Map, field names and Status are all read from this one shared instance, so every routine
    ''' here works on the same map.
    ''' </summary>
    Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()

    Public Sub CreateNewShape(ByRef strFolder As String, ByRef strFileName As String)
        On Error GoTo L1
        Dim strGraphic As String
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        strGraphic = GetSelGraphicType()

        ' "4" builds a polygon layer and "3" a polyline layer; any other graphic type returns
        ' without creating anything.
        If strGraphic = "4" Then
            pFeatureClass = CreateShapeFile(strFolder, strFileName, esriGeometryType.esriGeometryPolygon)
        ElseIf strGraphic = "3" Then
            pFeatureClass = CreateShapeFile(strFolder, strFileName, esriGeometryType.esriGeometryPolyline)
        End If

        Exit Sub
L1:
        If Err.Number = -2147220655 Then
            strFileName = InputBox("Invalid File Name.  Please enter new name.", "Invalid Filename - Re-enter.")
            ' Resume Next continues with the statement after the one that failed; the re-entered
            ' name reaches the caller through ByRef strFileName.
            Resume Next
        End If

        ErrorHandling.WriteErrorMsg(CStr(Err.Number), Err.Description, "CreateNewShape")
    End Sub

    ''' <summary>
    ''' strFileName is ByRef and may come back changed when the user is prompted for another name.
    ''' </summary>
    Public Function CreateShapeFile(ByRef strFolder As String, ByRef strFileName As String, ByRef geomType As esriGeometryType) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        On Error GoTo L0

        Dim strFullFileName As String
        Dim strFileNameOnly As String
        Dim iCode As Integer
        Dim iStart As Short
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        Dim pFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pGCS As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem
        Dim pGeomDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
        Dim pGeomDefEdit As ESRI.ArcGIS.Geodatabase.IGeometryDefEdit
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pPCS As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem
        Dim pSpatialRefFact As ESRI.ArcGIS.Geometry.ISpatialReferenceFactory2
        Dim pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pWorkspaceFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory

        ' Chop off ".shp" from end of File Name and Get full File Name
        If Microsoft.VisualBasic.Right(strFileName, 4) = ".shp" Then
            iStart = CShort(Len(strFileName) - 4)
            strFileNameOnly = Microsoft.VisualBasic.Left(strFileName, iStart)
        Else
            strFileNameOnly = strFileName
        End If

        ' strFolder is joined to the name with no separator, so it must already end with one for
        ' this path to point into the folder.
        strFullFileName = strFolder & strFileName
        'Send along new Folder and File Name.  If file of same name already exists, first delete it (entire files list).
        If (File_Exists(strFullFileName, False)) Then
            DeleteExistingShapefile(strFolder, strFileNameOnly)
        End If

        'Create a workspace
        pWorkspaceFactory = New ShapefileWorkspaceFactory
        pFeatureWorkspace = pWorkspaceFactory.OpenFromFile(strFolder, 0)

        'Create the Field Columns
        pFields = New Fields
        pFieldsEdit = pFields

        'Create a Geometry field.  Since this is the only Required Field, it will be ignored in all other Fields subs.
        pField = New Field
        pFieldEdit = pField
        pFieldEdit.Name_2 = "Shape"
        pFieldEdit.Type_2 = esriFieldType.esriFieldTypeGeometry

        'Create the Geometric Definition
        pGeomDef = New GeometryDef
        pGeomDefEdit = pGeomDef

        'Get the Factory Code of the current Map Projection
        pMap = singletonSBAS.Map
        If pMap.SpatialReference Is Nothing Then
            iCode = 0
        Else
            pSpatRef = pMap.SpatialReference
            iCode = pSpatRef.FactoryCode
        End If

        'Define the Spatial Ref and Shape Type for the new Feature Class.  Uses the Current Map Projection unless
        'Unknown.  In that case, it uses an Unknown Coordinate System.
        With pGeomDefEdit
            .GeometryType_2 = geomType
            If iCode = 0 Then
                .SpatialReference_2 = New UnknownCoordinateSystem
            Else
                pSpatialRefFact = New SpatialReferenceEnvironment

                'Test if Current Map Projection is Projected or Geographic
                If TypeOf (pMap.SpatialReference) Is IProjectedCoordinateSystem Then
                    pPCS = pSpatialRefFact.CreateProjectedCoordinateSystem(iCode)
                    .SpatialReference_2 = pPCS
                Else
                    pGCS = pSpatialRefFact.CreateGeographicCoordinateSystem(iCode)
                    .SpatialReference_2 = pGCS
                End If

            End If
        End With

        pFeatureClass = Nothing
        ' CreateTempShapefile returns True only once the class is created; any exception it meets
        ' comes to the handler below, leaving pFeatureClass Nothing, so no graphics are copied and
        ' no layer is added.
        If (CreateTempShapefile(strFileName, False, geomType, pMap.SpatialReference, pFeatureClass, strFolder)) Then
            Dim PGraphicsContainer As ESRI.ArcGIS.Carto.IGraphicsContainer
            Dim pGCS3 As ESRI.ArcGIS.Carto.IGraphicsContainerSelect
            PGraphicsContainer = CType(singletonSBAS.Map, ESRI.ArcGIS.Carto.IGraphicsContainer)
            PGraphicsContainer.Reset() 'reset to first element
            pGCS3 = CType(PGraphicsContainer, ESRI.ArcGIS.Carto.IGraphicsContainerSelect)

            'Add Graphics to new shape file
            AddGeometry2Shapefile(pFeatureClass, geomType, pGCS3, False)
            'Finally, add newly created shape file to ArcMap
            AddShapefile2Map(strFileName, strFolder)
        End If

        CreateShapeFile = pFeatureClass

        Exit Function

' Every branch below but the first leaves the return value as Nothing, because the assignment at
' the end of the body is skipped; CreateBasicSBASLayer treats Nothing as failure.
L0:
        If Err.Number = -2147220653 Then
            MsgBox("File of same name already exists in working directory.  Please use other filename.", MsgBoxStyle.Critical, "Duplicate Filename")
            ' The new name also goes back through ByRef strFileName; Resume tries the creation
            ' again with it.
            strFileName = InputBox("Enter Name for new Layer.", "New Layer")
            Resume
        ElseIf Err.Number = -2147220655 Then
            strFileName = InputBox("Invalid File Name.  Please enter new name.", "Invalid Filename - Re-enter.")
            ' CreateNewShape reads the selected graphic type again and starts over with the new
            ' name; its result does not become the return value of this call.
            CreateNewShape(strFolder, strFileName)
            'If File Not Loaded properly, essentially exit function.
        ElseIf Err.Number = -2147467259 Then
            ' Status False is the signal to users of the singleton that the layer did not load; no
            ' message is shown for this code.
            singletonSBAS.Status = False
        Else
            ErrorHandling.WriteErrorMsg(CStr(Err.Number), Err.Description, "CreateShapeFile")
        End If

    End Function

    ''' <summary>
    ''' Returns True only when a feature class was created and tagged with the alternative;
    ''' strLayerName comes back without ".shp" and possibly renamed by the user.
    ''' </summary>
    Public Function CreateBasicSBASLayer(ByRef theAlternative As SBAS2001.Alternative, ByRef strPath As String, ByRef strLayerName As String, _
                ByRef strGraphic As String, ByRef boSelectAll As Boolean, Optional ByRef boParentCell As Boolean = False) As Boolean
        On Error GoTo L2
        Dim i As Short
        Dim theLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pTempLayerName As String
        Dim strAltID As String, strAltLabel As String
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim strFullFileName As String

        '''''''''''''''''''''''
        '   Initialize Vars   '
        '''''''''''''''''''''''
        strAltID = theAlternative.Id
        strAltLabel = theAlternative.Label

        ' Normalises both names: "dunes.shp" gives strFullFileName strPath & "\dunes.shp" and
        ' strLayerName "dunes"; "dunes" gives the same pair.
        If Microsoft.VisualBasic.Right(strLayerName, 4) <> ".shp" Then
            strFullFileName = strPath & "\" & strLayerName & ".shp"
        Else
            strFullFileName = strPath & "\" & strLayerName
            strLayerName = Microsoft.VisualBasic.Left(strLayerName, Len(strLayerName) - 4)
        End If

        i = 1
        'Test if the File Name already Exists
        Do While File_Exists(strFullFileName, False)
            'Re-prompt user for New File Name
            pTempLayerName = strLayerName & CStr(i)
            strLayerName = InputBox("Sorry, file of same name already exists.  Please enter new name.", "New SBAS Layer", pTempLayerName)
            i = i + 1
            If Microsoft.VisualBasic.Right(strLayerName, 4) <> ".shp" Then
                strFullFileName = strPath & "\" & strLayerName & ".shp"
            End If
        Loop

        '''''''''''''''''''''''''''''''''''''''
        '   Build new Shape as necessary      '
        ''''''''''''''''''''''''''''''''''''''''
        pFeatureClass = Nothing
        ' A parent cell layer can only be a polygon; with boParentCell True any other graphic type
        ' creates nothing and the function returns False.
        If boParentCell = True Then
            If strGraphic = "4" Then 'Shape is Polygon Type
                pFeatureClass = CreateShapeFile(strPath, strLayerName, esriGeometryType.esriGeometryPolygon)
            End If
        Else
            If strGraphic = "3" Then
                pFeatureClass = CreateShapeFile(strPath, strLayerName, esriGeometryType.esriGeometryPolyline)
            ElseIf strGraphic = "4" Then
                pFeatureClass = CreateShapeFile(strPath, strLayerName, esriGeometryType.esriGeometryPolygon)
            End If
        End If

        '''''''''''''''''''''''''''''''
        '  Get New Shape from Map     '
        '    Add Graphics             '
        '''''''''''''''''''''''''''''''

        ' Get the New Featurelayer from the Map
        If Not pFeatureClass Is Nothing Then
            theLayer = GetLayerbyName(strLayerName)
            ' The new layer is found by its name; when AddShapefile2Map could not add it, nothing
            ' is tagged and the function returns False.
            If theLayer Is Nothing Then GoTo L2

            EditAltAttribute(strAltID, strAltLabel, theLayer)

            CreateBasicSBASLayer = True
            Exit Function
        End If
' Reached both on error and when no feature class was built or its layer was not added; in the
' second case Err.Number is 0, so nothing is logged and the function just returns False.
L2:
        If Err.Number Then
            ErrorHandling.WriteErrorMsg(CStr(Err.Number), Err.Description, "CreateBasicSBASLayer")
        End If
        CreateBasicSBASLayer = False
    End Function

    Public Sub CreateFieldAttribute(ByRef strFieldName As String, ByRef pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit, _
                ByRef fieldType As ESRI.ArcGIS.Geodatabase.esriFieldType, ByVal DefaultValue As Object)
        Try
            Dim pField As ESRI.ArcGIS.Geodatabase.IField
            Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
            pField = New Field
            pFieldEdit = pField

            'Populate Column Info for New Column
            pFieldEdit.Name_2 = strFieldName
            pFieldEdit.AliasName_2 = strFieldName
            ' Nothing leaves the field without a default value.
            pFieldEdit.DefaultValue_2 = DefaultValue
            pFieldEdit.Type_2 = fieldType

            'Add Field Info to Field Collection (FieldsEdit Interface)
            pFieldsEdit.AddField(pFieldEdit)

        Catch ex As Exception
            ' A field that fails is logged and left out, so the shapefile is still created without
            ' it.
            ErrorHandling.WriteErrorMsg(CStr(Err.Number), "Field: " & strFieldName & ", " & Err.Description, "CreateFieldAttribute")
        End Try

    End Sub

    Public Function CreateFeatureClass(workspace As IWorkspace2, featureDataset As IFeatureDataset, _
                featureClassName As String, fields As IFields, CLSID As UIDClass, CLSEXT As UIDClass, strConfigKeyword As String) As IFeatureClass
        'This procedure creates a Feature Class, or opens it if it already exists.
        Dim featureClass As IFeatureClass = Nothing
        ' An empty name returns Nothing before any workspace access.
        If featureClassName = "" Then Return Nothing
        Dim featureWorkspace As IFeatureWorkspace
        featureWorkspace = DirectCast(workspace, IFeatureWorkspace)
        ' An existing class is opened and returned as is; the fields, CLSID and keyword arguments
        ' are then ignored.
        If workspace.NameExists(esriDatasetType.esriDTFeatureClass, featureClassName) Then
            featureClass = featureWorkspace.OpenFeatureClass(featureClassName)
            Return featureClass
        End If


        'CLSID should be the InstanceCLSID, rather than the object oriented CoClass.
        If CLSID Is Nothing Then
            CLSID = New UIDClass
            CLSID.Value = "esriGeoDatabase.Feature"
        End If
        Dim ocDescription As IObjectClassDescription
        ocDescription = New ObjectClassDescription

        'If fields is nothing, get the default fields with the
        'objectclass description, which comprise OID and shape field. Optionally, add additional fields
        If fields Is Nothing Then
            fields = ocDescription.RequiredFields
            Dim fieldsEdit As IFieldsEdit
            fieldsEdit = CType(fields, IFieldsEdit)

            Dim field As IField
            Dim fieldEdit As IFieldEdit
            field = New ESRI.ArcGIS.Geodatabase.Field
            fieldEdit = field
            fieldEdit.Name_2 = "SampleField"
            fieldEdit.Type_2 = esriFieldType.esriFieldTypeString
            fieldEdit.IsNullable_2 = True
            fieldEdit.AliasName_2 = "Sample Field Column"
            fieldEdit.DefaultValue_2 = "test"
            fieldEdit.Editable_2 = True
            fieldEdit.Length_2 = 100
            fieldsEdit.AddField(field)

            fields = CType(fieldsEdit, IFields)
        End If

        '''''''''''''''''''''''''''''''''
        'find the name of the shape field
        ''''''''''''''''''''''''''''''''''
        Dim i As Integer
        Dim shapeFieldName As String = ""
        ' If several geometry fields exist the last one wins; with none, shapeFieldName stays
        ' empty.
        For i = 0 To fields.FieldCount - 1
            If fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then _
                    shapeFieldName = fields.Field(i).Name
        Next

        Dim fieldChecker As IFieldChecker
        fieldChecker = New FieldChecker
        Dim validatedFields As IFields = Nothing
        Dim enumFieldError As IEnumFieldError
        enumFieldError = Nothing
        fieldChecker.ValidateWorkspace = workspace
        ' Validation may rename fields for this workspace, so the validated set, not the original,
        ' is used below.
        fieldChecker.Validate(fields, enumFieldError, validatedFields)
        Try
            If featureDataset Is Nothing Then
                featureClass = featureWorkspace.CreateFeatureClass(featureClassName, _
                            validatedFields, CLSID, CLSEXT, esriFeatureType.esriFTSimple, _
                            shapeFieldName, strConfigKeyword)
            Else
                featureClass = featureDataset.CreateFeatureClass(featureClassName, _
                            validatedFields, CLSID, CLSEXT, esriFeatureType.esriFTSimple, _
                           shapeFieldName, strConfigKeyword)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return featureClass
    End Function

    Public Function CreateTempShapefile(ByVal sName As String, ByVal bHasMZ As Boolean, ByVal eGeometryType As esriGeometryType, _
                ByVal pSpatialReference As ISpatialReference, ByRef pFeatureClass As IFeatureClass, Optional ByVal sShapeDir As String = "") As Boolean
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pFieldEdit As IFieldEdit, pFieldEditID As IFieldEdit
        Dim pFieldsEdit As IFieldsEdit
        Dim pGeomDefEdit As IGeometryDefEdit
        Dim pUID As UID
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim strShapeFieldName As String
        Try
            pUID = New UIDClass

            'Create the Geometric Definition
            pGeomDefEdit = New GeometryDef
            With pGeomDefEdit
                .GeometryType_2 = eGeometryType
                ' One spatial index grid of size 1000, with an average of 2 points per shape.
                .GridCount_2 = 1
                .GridSize_2(0) = 1000
                .AvgNumPoints_2 = 2
                ' One flag drives both M and Z, so a shape cannot have one without the other.
                .HasM_2 = bHasMZ
                .HasZ_2 = bHasMZ
                .SpatialReference_2 = pSpatialReference
            End With

            'Create the Shape field
            pFieldEdit = New Field
            strShapeFieldName = "Shape"
            With pFieldEdit
                .Name_2 = strShapeFieldName
                .Type_2 = esriFieldType.esriFieldTypeGeometry
                .GeometryDef_2 = pGeomDefEdit
            End With

            'Create the ID field
            pFieldEditID = New Field
            With pFieldEditID
                .Name_2 = "ID"
                .Type_2 = esriFieldType.esriFieldTypeString
                .DefaultValue_2 = "new"
            End With

            ' Fields are added in this order, so Shape is first and ID second in the attribute
            ' table, ahead of the SBAS fields.
            pFieldsEdit = New Fields
            pFieldsEdit.AddField(pFieldEdit)
            pFieldsEdit.AddField(pFieldEditID)

            'Add the SBAS attribute fields
            CreateFieldAttribute(singletonSBAS.AltIDFld, pFieldsEdit, esriFieldType.esriFieldTypeString, "new")
            CreateFieldAttribute(singletonSBAS.AltNameFld, pFieldsEdit, esriFieldType.esriFieldTypeString, Nothing)
            CreateFieldAttribute(singletonSBAS.NameFld, pFieldsEdit, esriFieldType.esriFieldTypeString, Nothing)
            CreateFieldAttribute(singletonSBAS.SBASFld, pFieldsEdit, esriFieldType.esriFieldTypeString, Nothing)
            CreateFieldAttribute(singletonSBAS.ConfidenceFld, pFieldsEdit, esriFieldType.esriFieldTypeString, Nothing)
            CreateFieldAttribute(singletonSBAS.StartDateFld, pFieldsEdit, esriFieldType.esriFieldTypeDate, Nothing)
            CreateFieldAttribute(singletonSBAS.EndDateFld, pFieldsEdit, esriFieldType.esriFieldTypeDate, Nothing)
            ' Polygons get the four double fields below; every other type, including polylines,
            ' gets only QValFld.
            If eGeometryType = esriGeometryType.esriGeometryPolygon Then
                CreateFieldAttribute(singletonSBAS.DVFld, pFieldsEdit, esriFieldType.esriFieldTypeDouble, Nothing)
                CreateFieldAttribute(singletonSBAS.PlacementFld, pFieldsEdit, esriFieldType.esriFieldTypeDouble, Nothing)
                CreateFieldAttribute(singletonSBAS.RemoveFld, pFieldsEdit, esriFieldType.esriFieldTypeDouble, Nothing)
                CreateFieldAttribute(singletonSBAS.ResidualFld, pFieldsEdit, esriFieldType.esriFieldTypeDouble, Nothing)
            Else
                CreateFieldAttribute(singletonSBAS.QValFld, pFieldsEdit, esriFieldType.esriFieldTypeDouble, Nothing)
            End If

            'Create the shape file in the given folder
            pWorkspaceFactory = New ShapefileWorkspaceFactory
            pFeatureWorkspace = pWorkspaceFactory.OpenFromFile(sShapeDir, 0)
            pUID.Value = "esriGeoDatabase.Feature"
            ' No extension CLSID and an empty config keyword; the new class reaches the caller
            ' through ByRef pFeatureClass.
            pFeatureClass = pFeatureWorkspace.CreateFeatureClass(sName, pFieldsEdit, pUID, Nothing, esriFeatureType.esriFTSimple, strShapeFieldName, "")

            CreateTempShapefile = True

            'Destroy object var
            pUID = Nothing
            pFieldEditID = Nothing
            pFieldEdit = Nothing
            pFieldsEdit = Nothing
            pGeomDefEdit = Nothing
            pWorkspaceFactory = Nothing
            pFeatureWorkspace = Nothing
            ' The references are dropped first so the collection can reclaim their COM wrappers.
            GC.Collect()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function ValidateTableName(workspace As IWorkspace, tableName As String) As String
        'Create a fieldchecker
        Dim fieldChecker As IFieldChecker
        fieldChecker = New FieldChecker
        Dim validatedName As String
        validatedName = String.Empty

        'Set the workspace 
        fieldChecker.ValidateWorkspace = workspace

        ' validatedName stays empty unless the checker sets it.
        fieldChecker.ValidateTableName(tableName, validatedName)
        Return validatedName
    End Function

    Public Sub AddGeometry2Shapefile(ByRef pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef geomType As ESRI.ArcGIS.Geometry.esriGeometryType, ByRef pGCS As ESRI.ArcGIS.Carto.IGraphicsContainerSelect, Optional ByVal makeZAware As Boolean = False)
        ' pGCS used to access the selected graphic Elements on the map (layoutview)
        ' Each selected graphic whose geometry type matches geomType is stored
        ' as a new feature in the output feature class.

        'Use created feature class above to add graphic to the geodatabase (local datasource file,
        ' i.e. here to the new Shape file )

        Dim pOutDS As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pElement As ESRI.ArcGIS.Carto.IElement
        Dim pEnumElm As ESRI.ArcGIS.Carto.IEnumElement
        Dim pFeatBuffer As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
        Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pOutFCgeom As ESRI.ArcGIS.Geometry.IGeometry
        Dim pWSedit As ESRI.ArcGIS.Geodatabase.IWorkspaceEdit
        Dim i As Integer
        Dim pPolyg As ESRI.ArcGIS.Geometry.IPolygon
        Dim pEnumV As ESRI.ArcGIS.Geometry.IEnumVertex
        Dim pPt As ESRI.ArcGIS.Geometry.IPoint
        Dim pPtColl As ESRI.ArcGIS.Geometry.IPointCollection
        Dim pZAware As ESRI.ArcGIS.Geometry.IZAware
        Dim pPartIndex As Integer
        Dim pVerIndex As Integer
        Dim iX As Integer
        Dim pPolyline As ESRI.ArcGIS.Geometry.IPolyline
        Dim pEnumV2 As ESRI.ArcGIS.Geometry.IEnumVertex
        Dim pPt2 As ESRI.ArcGIS.Geometry.IPoint
        Dim pPtColl2 As ESRI.ArcGIS.Geometry.IPointCollection
        Dim pZaware2 As ESRI.ArcGIS.Geometry.IZAware
        Dim pPartindex2 As Integer
        Dim pVerindex2 As Integer
        Dim pPointOnly As ESRI.ArcGIS.Geometry.IPoint
        Dim pZaware3 As ESRI.ArcGIS.Geometry.IZAware

        Try
            'Get the list of selected elements from the active view

            pEnumElm = pGCS.SelectedElements
            pElement = pEnumElm.Next

            ' Hold the output feature class reference and open edit session before adding the graphics

            pOutDS = pOutFC
            pWSedit = pOutDS.Workspace
            ' An edit session already open on this workspace is reused rather than restarted.
            If pWSedit.IsBeingEdited = False Then
                pWSedit.StartEditing(False) ' Start in a nonundo/redo editing state 
            End If
            pFeatBuffer = pOutFC.CreateFeatureBuffer
            pOutFCgeom = Nothing

            'loop through all of the selected elements adding each one to the feature class
            Do Until pElement Is Nothing

                ' Only selected graphics whose geometry type equals the requested type are stored;
                ' selected polylines are skipped when building a polygon layer, and if none match
                ' the shapefile stays empty.
                If pElement.Geometry.GeometryType = geomType Then    ' Import Polylines or Polygons, match to graphic shape 
                    If makeZAware = True Then
                        If pElement.Geometry.GeometryType = esriGeometryType.esriGeometryPolygon Then   ' Handle Polygons
                            pPtColl = pElement.Geometry
                            pEnumV = pPtColl.EnumVertices
                            pPt = Nothing

                            pEnumV.Next(pPt, pPartIndex, pVerIndex)
                            i = 0
                            Do Until pPt Is Nothing
                                ' i counts vertices across all parts in enumeration order, which
                                ' is the flat index UpdatePoint expects, so every vertex gets Z =
                                ' 0 before the geometry is marked Z-aware.
                                pPt.Z = 0
                                pPtColl.UpdatePoint(i, pPt)
                                pEnumV.Next(pPt, pPartIndex, pVerIndex)
                                i = i + 1
                            Loop

                            pPolyg = CType(pPtColl, ESRI.ArcGIS.Geometry.IPolygon)
                            pZAware = CType(pPolyg, ESRI.ArcGIS.Geometry.IZAware)
                            pZAware.ZAware = True
                            pOutFCgeom = pPolyg
                        ElseIf pElement.Geometry.GeometryType = esriGeometryType.esriGeometryPolyline Then   ' Handle Polylines
                            pPtColl2 = pElement.Geometry
                            pEnumV2 = pPtColl2.EnumVertices
                            pPt2 = Nothing
                            pEnumV2.Next(pPt2, pPartindex2, pVerindex2)
                            iX = 0
                            Do Until pPt2 Is Nothing
                                pPt2.Z = 0
                                pPtColl2.UpdatePoint(iX, pPt2)
                                pEnumV2.Next(pPt2, pPartindex2, pVerindex2)
                                iX = iX + 1
                            Loop
                            pPolyline = CType(pPtColl2, ESRI.ArcGIS.Geometry.IPolyline)
                            pZaware2 = CType(pPolyline, ESRI.ArcGIS.Geometry.IZAware)
                            pZaware2.ZAware = True
                            pOutFCgeom = pPolyline
                        ElseIf pElement.Geometry.GeometryType = esriGeometryType.esriGeometryPoint Then   ' Handle Points
                            pPointOnly = CType(pElement.Geometry, ESRI.ArcGIS.Geometry.IPoint)
                            pZaware3 = CType(pPointOnly, ESRI.ArcGIS.Geometry.IZAware)
                            pZaware3.ZAware = True
                            pPointOnly.Z = 0
                            pOutFCgeom = pPointOnly
                        End If

                        ' Now Create a new row in the feature class, and copy the geometry from selected graphic element
                        pFeature = pOutFC.CreateFeature
                        pFeature.Shape = pOutFCgeom
                        pFeature.Store()
                    Else
                        ' Without makeZAware the graphic's geometry is stored unchanged.
                        pOutFCgeom = pElement.Geometry
                        ' Now Create a new row in the feature class, and copy the geometry from selected graphic element
                        pFeature = pOutFC.CreateFeature
                        pFeature.Shape = pOutFCgeom
                        pFeature.Store()
                    End If

                End If

                pElement = pEnumElm.Next
            Loop

            'Check the workspaceedit state
            If pWSedit.IsBeingEdited = True Then
                ' Saves the edits and ends the session, including one that was already open before
                ' this call.
                pWSedit.StopEditing(True)
            End If
            pElement = Nothing : pFeature = Nothing
            pOutFCgeom = Nothing : pOutDS = Nothing
            pWSedit = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Public Sub AddShapefile2Map(ByVal sShapeFile As String, ByVal sShapeFileDir As String)
        '---- Add Shape file to current Map ----
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pWorkspaceFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory

        Try
            pWorkspaceFactory = New ShapefileWorkspaceFactory
            pFeatureWorkspace = CType(pWorkspaceFactory.OpenFromFile(sShapeFileDir, 0), IFeatureWorkspace)
            pFeatureLayer = New FeatureLayer
            ' Opens the class by name in the folder's shapefile workspace; a missing file raises
            ' and is only reported in a message box.
            pFeatureLayer.FeatureClass = pFeatureWorkspace.OpenFeatureClass(sShapeFile)
            ' The layer takes its name from the alias of the opened class.
            pFeatureLayer.Name = pFeatureLayer.FeatureClass.AliasName
            pFeatureLayer.Visible = True ' or false to not show up
            singletonSBAS.Map.AddLayer(pFeatureLayer)

            'Destroy object var
            pWorkspaceFactory = Nothing
            GC.Collect()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Module
