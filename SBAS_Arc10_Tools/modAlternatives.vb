Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Module modAlternatives

    ''' <summary>
    ''' All methods in this module share this one form instance and its SBAS object.
    ''' </summary>
    Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()
    Public strAltArray() As AlternativeRecord
    Public strSelAltArray() As String

    'Counts the number of Alternatives in the Alt Array
    Function AltCount() As Short
        Dim i As Short
        Dim j As Short
        ' The loop counts every slot from 0 to UBound, so UBound 2 gives 3.
        For j = 0 To UBound(strAltArray)
            i = i + 1
        Next
        Return i
    End Function

    'Creates a new instance of an alternative in C++
    Function CreateAlternative() As SBAS2001.Alternative
        On Error GoTo ErrorHandler
        Dim strAltID As String
        Dim strNewAltName As String

        Dim bolCheckforDup As Boolean
        Dim bolCreateAlt As Boolean


        CreateAlternative = Nothing

        strNewAltName = InputBox("Enter the name of the new alternative", _
                "Enter Alternative Name", "Alt")
        ' InputBox returns an empty string both when cancelled and when left blank; either one
        ' stops creation.
        If String.IsNullOrEmpty(strNewAltName) Then
            MsgBox("Creation of an Alternative cancelled by user.", MsgBoxStyle.Information, "Action Cancelled")
            Return Nothing
        End If

        'check for duplicate alternative names
        bolCheckforDup = CheckDupAlt(strNewAltName)

        ' The user is asked again until the name is not in strAltArray. Spaces are removed only
        ' after this check passes.
        Do While bolCheckforDup = True
            strNewAltName = InputBox("Alternative Name already exists. " & vbNewLine & vbNewLine & _
                            "Enter in New Name for New Alternative", "Enter Alternative Name", "Alt1")
            bolCheckforDup = CheckDupAlt(strNewAltName)

        Loop

        'remove spaces in Alt names
        strNewAltName = Replace(strNewAltName, " ", "")

        ' The creation result is reported through bolCreateAlt, which is read right after this
        ' call.
        strAltID = singletonSBAS.SBAS.CreateAlternative(strNewAltName, bolCreateAlt)

        'check to see if alternative was created

        If bolCreateAlt = False Then
            MsgBox("You have not created an instance of an Alternative.", MsgBoxStyle.Information, "Alternative Not Created")
            Return Nothing
        Else

            'Set current alternative
            CreateAlternative = singletonSBAS.SBAS.SetCurrentAlternative(strAltID)

            'Load alternative instances into the array
            LoadAltArray(CreateAlternative.Id, CreateAlternative.Label)

            'clear out SaveAltPath to prevent saving over itself
            If singletonSBAS.SBAS.GetNumberAlternatives > 1 Then
                singletonSBAS.SaveAltPathFileName = ""
            End If

        End If

        Exit Function

ErrorHandler:
        WriteErrorMsg(Err.Number, Err.Description, "CreateAlternative")
        Exit Function

    End Function

    'Reads Alternative from SBD file
    Function ReadfromSBDFile(ByRef strFilePath As String) As String
        On Error GoTo ErrorHandler
        Dim AltArray() As String
        Dim AltArray2() As String
        Dim AltArray3() As String
        Dim strAltText As String
        Dim strIDLabel As String
        Dim strAltLabel As String

        FileOpen(1, strFilePath, OpenMode.Input)
        strAltText = LineInput(1)
        FileClose(1)
        ' Only the first line of the file is parsed. For a line "x&y{ABC}Label", the text after
        ' the first "&" is "y{ABC}Label", the text after its "{" is "ABC}Label", the label is
        ' "Label", and the function returns "{ABC}".
        AltArray = Split(strAltText, "&")
        strIDLabel = AltArray(1)
        AltArray2 = Split(strIDLabel, "{")
        ReadfromSBDFile = AltArray2(1)
        AltArray3 = Split(ReadfromSBDFile, "}")
        strAltLabel = Trim(AltArray3(1))
        AltArray3 = Split(ReadfromSBDFile, "}")
        ReadfromSBDFile = "{" & AltArray3(0) & "}"

        FileClose(1)
        Exit Function

ErrorHandler:
        ' Error 55 means file number 1 was still open from an earlier read. It is closed and
        ' reopened, and Resume Next then retries the statement after the failed open.
        If Err.Number = 55 Then
            FileClose(1)
            FileOpen(1, strFilePath, OpenMode.Input)
            Resume Next
        End If
        ' Error 75 is a path or file access failure. The function then returns no text, which
        ' callers compare equal to "".
        If Err.Number = 75 Then
            Exit Function
        End If
        WriteErrorMsg(Err.Number, Err.Description, "ReadfromSBDFile")
        Exit Function

    End Function

    'load sbd file
    Function LoadAltinSession(ByRef strFilePathName As String) As SBAS2001.Alternative
        On Error GoTo ErrorHandler

        Dim iCount As Short
        Dim iCount2 As Short
        Dim strPathParts As Object
        Dim strFileAltID As String
        Dim strFilePath As String

        Dim strSplit As Object
        Dim strFilePath2 As String
        Dim bAltStatus As Boolean
        Dim strAltID As String
        Dim strAltAddID As String

        LoadAltinSession = Nothing

        'set default attributes
        singletonSBAS.SetDefaultAttributes()

        ' Only a lowercase ".sbd" splits here, so the stem is upper-cased and the extension
        ' re-added, e.g. "C:\data\alt1.sbd" becomes "C:\DATA\ALT1.sbd". The upper-cased path is
        ' what gets stored as the SBAS file location.
        strSplit = Split(strFilePathName, ".sbd")
        strFilePath = UCase(strSplit(0)) & ".sbd"
        singletonSBAS.SBASFileLocation = strFilePath

        iCount2 = 0


        strPathParts = Split(strFilePath, "\")

        For iCount = 1 To UBound(strPathParts)
            iCount2 = iCount2 + 1
        Next iCount

        ' After the loop iCount2 equals UBound(strPathParts), so this is the last path segment. For
        ' example, "C:\A\B.sbd" gives "B.sbd".
        strFilePath2 = strPathParts(iCount2)


        'Load alternative name
        If ReadfromSBDFile(strFilePath) = "" Then
            Exit Function
        Else
            strFileAltID = Trim(ReadfromSBDFile(strFilePath))

        End If

        'Load sbd into SBAS
        bAltStatus = singletonSBAS.SBAS.LoadData(strFilePath)

        'create the alternative
        If bAltStatus = True Then
            ' The file's first line names the braced ID of the alternative LoadData loaded.
            ' LoadAltinSession stays Nothing when LoadData fails, and reading its
            ' Label below then goes to the error handler.
            LoadAltinSession = singletonSBAS.SBAS.SetCurrentAlternative(strFileAltID)
        End If

        strAltAddID = 1

        'rename alternative if the name already exists
        GoTo CheckConflict
LoadConflict:
        LoadAltinSession.Label = LoadAltinSession.Label & "_" & strAltAddID
' strAltAddID never changes, so each pass appends another "_1". For example, "Alt" becomes "Alt_1"
' and then "Alt_1_1" until the label is unique in strAltArray.
CheckConflict:
        If CheckDupAlt(LoadAltinSession.Label) = True Then
            GoTo LoadConflict
        End If

        'load alternative instance into array
        strAltID = LoadAltinSession.Id
        LoadAltArray(strAltID, LoadAltinSession.Label)


        Exit Function

ErrorHandler:
        If Err.Number = 55 Then
            FileClose(1)
            strFileAltID = Trim(ReadfromSBDFile(strFilePath))
            Resume Next
        End If
        WriteErrorMsg(Err.Number, Err.Description, "LoadAltisSession")
        Exit Function

    End Function

    'return the name of the last alternative loaded
    Function GetLastLoadedAlt() As SBAS2001.Alternative
        On Error GoTo ErrorHandler

        Dim strAltID As String
        Dim intAlt As Short
        Dim strLastAltName As String

        'set integer to number of last record
        intAlt = UBound(strAltArray)

        'set string to the name of the alternative in the relative position
        strLastAltName = strAltArray(UBound(strAltArray)).AltName

        'set alternative ID
        strAltID = strAltArray(UBound(strAltArray)).ID
        GetLastLoadedAlt = singletonSBAS.SBAS.GetAlternative(strAltID)

        Exit Function

ErrorHandler:
        WriteErrorMsg(Err.Number, Err.Description, "GetLastLoadedAlt")
        Exit Function

    End Function

    'Loads Alternative name and ID into array.  Renames any duplicative alternative names
    Public Sub LoadAltArray(ByRef AlternativeID As String, ByRef AlternativeName As String)
        On Error GoTo ErrorHandler

        Dim i As Short
        Dim strID As String
        Dim bolCheckName As Boolean
        Dim iAddNum As Integer
        Dim strAddNum As String

        'Check to see if array is filled.  If not, no need to copy
        If UBound(strAltArray) = 0 And LBound(strAltArray) = 0 And strAltArray(0).RecCount = 0 Then
            ReDim Preserve strAltArray(0)
        Else
            i = strAltArray(UBound(strAltArray)).RecCount
            ReDim Preserve strAltArray(i)
        End If

        'Check to see if alternative ID is in the array
        'if it is, then drop the slot added above and exit
        For i = 0 To UBound(strAltArray)
            strID = strAltArray(i).ID
            If strID = AlternativeID Then
                If i < UBound(strAltArray) Then ReDim Preserve strAltArray(UBound(strAltArray) - 1)
                Exit Sub
            End If
        Next

        bolCheckName = CheckDupAlt(AlternativeName)
        ' Suffixes are tried from "_1" upward until one is free. If "Alt" and "Alt_1" exist, the
        ' name becomes "Alt_2". AlternativeName is ByRef, so the caller's variable receives the
        ' new name.
        If bolCheckName = True Then
            iAddNum = 1
            strAddNum = AlternativeName & "_" & iAddNum

            bolCheckName = CheckDupAlt(strAddNum)
            Do While bolCheckName = True
                iAddNum = iAddNum + 1
                strAddNum = AlternativeName & "_" & iAddNum
                bolCheckName = CheckDupAlt(strAddNum)
            Loop
            MsgBox("An Alternative of this name already exists.  The Alternative has been renamed to: " & AlternativeName & "_" & iAddNum)
            'change the name of the alternative to avoid conflicts
            AlternativeName = AlternativeName & "_" & iAddNum
        End If

        ' The new record always goes into the last slot, and RecCount is set to UBound + 1.
        ' GetLastLoadedAlt and the resize above both rely on this.
        strAltArray(UBound(strAltArray)).AltName = AlternativeName
        strAltArray(UBound(strAltArray)).ID = AlternativeID
        strAltArray(UBound(strAltArray)).RecCount = UBound(strAltArray) + 1
        Exit Sub

ErrorHandler:
        ' Error 9 is raised when strAltArray has never been dimensioned. Execution carries on at
        ' the next statement instead of reporting it.
        If Err.Number = 9 Then
            Dim iCount As Short
            iCount = 0
            Resume Next
        End If
        WriteErrorMsg(Err.Number, Err.Description, "LoadAltArray")
        Exit Sub

    End Sub

    'Checks to see if the alternative name is already in the array
    Function CheckDupAlt(ByRef strNewAltName As String) As Boolean
        On Error GoTo ErrorHandler

        Dim strAltName As String
        Dim i As Short
        Dim iNumberAlts As Short

        iNumberAlts = UBound(strAltArray)

        If UBound(strAltArray) = 0 And LBound(strAltArray) = 0 And strAltArray(0).RecCount = 0 Then
            ReDim Preserve strAltArray(0)
        Else
            ReDim Preserve strAltArray(iNumberAlts)
        End If


        For i = 0 To UBound(strAltArray)
            strAltName = strAltArray(i).AltName
            ' Names are compared after trimming both sides, so "Alt " and "Alt" count as
            ' duplicates. Trim turns an unset slot name into "", which matches an empty new name.
            If Trim(strAltName) = Trim(strNewAltName) Then
                CheckDupAlt = True
                Exit Function
            End If
        Next

        Exit Function

ErrorHandler:
        ' An undimensioned strAltArray raises error 9. The check then continues and falls through
        ' with the default False.
        If Err.Number = 9 Then
            Dim iCount As Short
            iCount = 0
            Resume Next
        End If
        WriteErrorMsg(Err.Number, Err.Description, "CheckDupAlt")
        Exit Function

    End Function

    'set the Current Alternative
    Function CurrentAlternative(ByRef selectedAlt As String) As SBAS2001.Alternative
        On Error GoTo ErrorHandler
        Dim strAltName As String
        Dim iRecNum As Short
        Dim strAltID As String
        Dim selAlt As SBAS2001.Alternative
        Dim iCount2 As Short


        selAlt = Nothing
        CurrentAlternative = Nothing
        iRecNum = UBound(strAltArray)

        If UBound(strAltArray) = 0 And LBound(strAltArray) = 0 And strAltArray(0).RecCount = 0 Then
            ReDim Preserve strAltArray(0)
        Else
            ReDim Preserve strAltArray(iRecNum)
        End If

        For iCount2 = 0 To UBound(strAltArray)
            strAltName = strAltArray(iCount2).AltName
            If Trim(strAltName) = Trim(selectedAlt) Then
                strAltID = strAltArray(iCount2).ID
                selAlt = singletonSBAS.SBAS.SetCurrentAlternative(strAltID)
                CurrentAlternative = selAlt
                Exit Function
            End If
        Next
        CurrentAlternative = selAlt

        Exit Function

ErrorHandler:
        If Err.Number = 9 Then
            Dim iCount As Short
            iCount = 0
            Resume Next
        End If

        WriteErrorMsg(Err.Number, Err.Description, "CurrentAlternative")
        Exit Function

    End Function

    'get location in array (or order in which alternative was created) of Alternative ID
    Function GetRecNumofAlt(ByRef strAltName As String) As Short
        On Error GoTo Errorhandler

        Dim i As Short
        Dim strTestName As String

        For i = 0 To UBound(strAltArray)
            strTestName = strAltArray(i).AltName

            If Trim(strTestName) = Trim(strAltName) Then
                ' No match returns 0, the same value as a match in the first slot.
                Return i
            End If
        Next i

        Exit Function

Errorhandler:
        WriteErrorMsg(Err.Number, Err.Description, "GetRecNumofAlt")
        Exit Function

    End Function

    'return the alternative from the layer
    Function GetAltByLayerName(ByRef strLayerName As String) As SBAS2001.Alternative
        On Error GoTo ErrorHandler

        Dim pLayer As ILayer
        Dim pFClass As IFeatureClass
        Dim pFCursor As IFeatureCursor
        Dim pFeatLayer As IFeatureLayer
        Dim pFeat As IFeature
        Dim strAltID As String

        'return the layer name
        pLayer = GetLayerbyName(strLayerName)

        pFeatLayer = pLayer
        pFClass = pFeatLayer.FeatureClass
        ' Only the first feature is read; every feature of the layer is taken to carry the same
        ' alternative ID.
        pFCursor = pFClass.Search(Nothing, False)
        pFeat = pFCursor.NextFeature()
        ' An empty layer falls back to the most recently added record in strAltArray.
        If pFeat Is Nothing Then
            GetAltByLayerName = GetLastLoadedAlt()
            Exit Function
        End If
        strAltID = pFeat.Value(pFCursor.FindField(singletonSBAS.AltIDFld))

        'return the alternative name from the layer
        GetAltByLayerName = singletonSBAS.SBAS.GetAlternative(strAltID)


        Exit Function

ErrorHandler:
        WriteErrorMsg(Err.Number, Err.Description, "GetAltbyLayerName")
        Exit Function

    End Function

    'returns the ID based on the Alternative name using information from array
    Function GetIDofAlt(ByRef strAltName As String) As String
        On Error GoTo ErrorHandler

        Dim i As Short
        Dim strTestName As String

        GetIDofAlt = String.Empty

        For i = 0 To UBound(strAltArray)
            strTestName = strAltArray(i).AltName

            If Trim(strTestName) = Trim(strAltName) Then
                ' An empty string is returned when no trimmed name matches.
                Return strAltArray(i).ID
            End If
        Next i

        Exit Function

ErrorHandler:
        WriteErrorMsg(Err.Number, Err.Description, "GetIDofAlt")
        Exit Function

    End Function

    'get alternative by gridcell ID
    Function GetAltbyCellID(ByRef strCellID As String) As SBAS2001.Alternative
        On Error GoTo ErrorHandler
        Dim iSubLayers As Short
        Dim i As Short
        Dim app As IApplication = Nothing
        Dim pRot As AppROT
        Dim pCompLayer As ICompositeLayer
        Dim pSubCursor As ICursor = Nothing
        Dim pDoc As IMxDocument
        Dim pFeatClass As IFeatureClass
        Dim pFeatLayer As IFeatureLayer
        Dim pGroupLayerCheck As IGroupLayer
        Dim pLayer_SF As ILayer
        Dim pMap As IMap
        Dim pRow As IRow
        Dim pSpatialFilter As ISpatialFilter
        Dim pSubLayer_SF As ILayer
        Dim pTable As ITable
        Dim strID As String
        Dim pAlt As SBAS2001.Alternative


        pRot = New AppROT

        'Get an application object
        For i = 0 To pRot.Count - 1
            If TypeOf pRot.Item(i) Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                app = pRot.Item(i)
                Exit For
            End If
        Next

        pDoc = app.Document
        pMap = pDoc.FocusMap

        For i = 0 To pMap.LayerCount - 1
            pLayer_SF = pMap.Layer(i)
            If TypeOf pLayer_SF Is IGroupLayer Then
                pGroupLayerCheck = pLayer_SF
                pCompLayer = pGroupLayerCheck
                For iSubLayers = 0 To pCompLayer.Count - 1
                    pSubLayer_SF = pCompLayer.Layer(iSubLayers)
                    'check if layer is part of SBAS
                    If Check_IsCellLayer(i, True, iSubLayers) = True Then
                        pLayer_SF = pSubLayer_SF
                        pFeatLayer = pLayer_SF
                        pFeatClass = pFeatLayer.FeatureClass
                        pTable = pFeatClass
                        pSpatialFilter = New SpatialFilter
                        ' Single quotes in the cell ID are doubled so the value stays inside the
                        ' quoted literal of the where clause.
                        pSpatialFilter.WhereClause = singletonSBAS.IDFld & "='" & Replace(strCellID, "'", "''") & "'"
                        pSubCursor = pTable.Search(pSpatialFilter, False)
                        If Not pSubCursor Is Nothing Then
                            pRow = pSubCursor.NextRow
                            Dim iFieldLoc As Short
                            iFieldLoc = pTable.FindField(singletonSBAS.AltIDFld)
                            ' Only the first matching row is read. Later matching layers overwrite
                            ' pAlt, so the last one found in layer order is returned.
                            strID = pRow.Value(iFieldLoc)
                            pAlt = singletonSBAS.SBAS.GetAlternative(strID)
                        End If
                    End If
                Next
            Else
                If Check_IsCellLayer(i, False, 0) = True Then
                    pFeatLayer = pLayer_SF
                    pFeatClass = pFeatLayer.FeatureClass
                    pTable = pFeatClass
                    pSpatialFilter = New SpatialFilter
                    pSpatialFilter.WhereClause = singletonSBAS.IDFld & "='" & Replace(strCellID, "'", "''") & "'"
                    pSubCursor = pTable.Search(pSpatialFilter, False)
                    If Not pSubCursor Is Nothing Then
                        pRow = pSubCursor.NextRow
                        Dim iFieldLoc As Short
                        iFieldLoc = pTable.FindField(singletonSBAS.AltIDFld)
                        strID = pRow.Value(iFieldLoc)
                        pAlt = singletonSBAS.SBAS.GetAlternative(strID)
                    End If
                End If

            End If
        Next i
        pSubCursor.Flush()
        pSubCursor = Nothing

        GetAltbyCellID = pAlt

        Exit Function

ErrorHandler:
        ' Errors 91 and 13 are passed over so that the search goes on with the next statement or
        ' layer.
        If Err.Number = 91 Or Err.Number = 13 Then
            Resume Next
        End If
        WriteErrorMsg(Err.Number, Err.Description, "GetAltbyCellID")
        Exit Function

    End Function

    'apply alternative to layer
    Function ApplyAlttoLayers(ByRef theAlternative As SBAS2001.Alternative, ByRef selLayers As String) As Boolean

        'run through the layers that are selected and make sure they are appropriate
        On Error GoTo ErrorHandler

        Dim strLayerNames() As String
        Dim strLayerName As String
        Dim strAltName As String
        Dim strAltID As String
        Dim iFieldLoc As Short
        Dim iFieldLoc2 As Short
        Dim iField As Short
        Dim dQVal As Double
        Dim dResid As Double
        Dim iLayer As Short
        Dim iMapLayer As Short
        Dim pActiveView As IActiveView
        Dim pApp As IApplication = Nothing
        Dim pCell As SBAS2001.Cell
        Dim pDoc As IMxDocument
        Dim pFeatClass As IFeatureClass
        Dim pFCursor As IFeatureCursor = Nothing
        Dim pFeatLayer As IFeatureLayer
        Dim pFeat As IFeature
        Dim pLayer As ILayer
        Dim pMap As IMap
        Dim pRot As AppROT
        Dim strFLuxID As String = String.Empty

        'Load Alternative ID
        strAltID = theAlternative.Id
        strAltName = theAlternative.Label

        'load the flux values into the alternative
        'loop through the layers that are selected
        'get selected layers from toc
        'load layer names into string array

        'Get the application object
        pRot = New AppROT
        For iLayer = 0 To pRot.Count - 1
            If TypeOf pRot.Item(iLayer) Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                pApp = pRot.Item(iLayer)
                Exit For
            End If
        Next

        pDoc = pApp.Document
        pMap = pDoc.FocusMap
        ' selLayers is a comma-separated list, and each name must equal a top-level layer name
        ' exactly.
        strLayerNames = Split(selLayers, ",")

        For iLayer = 0 To UBound(strLayerNames)  'step through each layer name in the array

            'loop through to determine which layers are selected from the TOC
            'capture this to the layer name array
            strLayerName = strLayerNames(iLayer)

            For iMapLayer = 0 To pMap.LayerCount - 1
                If pMap.Layer(iMapLayer).Name = strLayerName Then
                    pLayer = pMap.Layer(iMapLayer)
                    pFeatLayer = pLayer
                    pFeatClass = pFeatLayer.FeatureClass
                    pFCursor = pFeatClass.Search(Nothing, False)
                    pFeat = pFCursor.NextFeature()

                    'determine which field the Alternative ID, name, and SBAS file are in
                    iFieldLoc = pFCursor.FindField(singletonSBAS.AltIDFld)
                    iFieldLoc2 = pFCursor.FindField(singletonSBAS.AltNameFld)

                    iField = pFCursor.FindField(singletonSBAS.SBASFld)

                    Do While pFeat IsNot Nothing
                        pFeat.Value(iFieldLoc) = strAltID
                        pFeat.Value(iFieldLoc2) = strAltName
                        pFeat.Value(iField) = ""

                        'load flux and residual values into Alternative

                        'load flux value into the alternative based on flux name
                        If pFeatClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatClass.ShapeType = esriGeometryType.esriGeometryLine Then

                            ' For line layers one flux per feature is created, keyed by the
                            ' feature's NameFld value, and its Q value is written back to QValFld.
                            strFLuxID = theAlternative.CreateFlux(pFeat.Value(pFCursor.FindField(singletonSBAS.NameFld)), True)
                            dQVal = theAlternative.GetFlux(strFLuxID).Qvalue

                            pFeat.Value(pFCursor.FindField(singletonSBAS.QValFld)) = dQVal


                            'load residual value into the alternative based on cell name
                        ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon Then

                            strFLuxID = theAlternative.CreateCell(pFeat.Value(pFCursor.FindField(singletonSBAS.NameFld)), True)
                            pCell = theAlternative.GetCell(strFLuxID)
                            ' A placement and a removal are added to the new cell before its
                            ' residual is read.
                            pCell.AddPlacement()
                            pCell.AddRemoval()
                            dResid = theAlternative.GetCell(strFLuxID).Residual

                            pFeat.Value(pFCursor.FindField(singletonSBAS.ResidualFld)) = dResid

                        End If

                        ' The created flux or cell ID is stored in IDFld. RestoreAlternativeValues
                        ' looks values up by this ID later.
                        pFeat.Value(pFCursor.FindField(singletonSBAS.IDFld)) = strFLuxID

                        'Store changes to the Attribute Table
                        pFeat.Store()

                        'Get next feature in the layer
                        pFeat = pFCursor.NextFeature()
                    Loop

                    'clean up
                    pFCursor.Flush()

                End If


            Next iMapLayer

        Next iLayer

        pActiveView = pDoc.FocusMap
        pActiveView.Refresh()

        ' True is returned only when every layer was processed without reaching the error handler.
        ApplyAlttoLayers = True


        Exit Function

ErrorHandler:
        WriteErrorMsg(Err.Number, Err.Description, "ApplyAlttoLayers")
        ApplyAlttoLayers = False
        Exit Function

    End Function

    'Restores Alternative Values
    Sub RestoreAlternativeValues(ByRef theAlternative As SBAS2001.Alternative, ByRef pFeatClass As IFeatureClass)
        On Error GoTo ErrorHandler

        Dim dValue As Double
        Dim iFieldLoc As Short
        Dim iValueLoc As Short
        Dim pResultsCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim strID As String
        Dim pCell As SBAS2001.Cell

        pResultsCursor = pFeatClass.Search(Nothing, False)
        pFeat = pResultsCursor.NextFeature()
        iFieldLoc = pResultsCursor.FindField(singletonSBAS.IDFld)

        Do While pFeat IsNot Nothing
            'determine id of flux
            strID = pFeat.Value(iFieldLoc)

            'output flux attributes

            If pFeatClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatClass.ShapeType = esriGeometryType.esriGeometryLine Then

                'first, flux value

                dValue = theAlternative.GetFlux(strID).Qvalue
                iValueLoc = pResultsCursor.FindField(singletonSBAS.QValFld)

            ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                pCell = theAlternative.GetCell(strID)
                dValue = pCell.Residual
                iValueLoc = pResultsCursor.FindField(singletonSBAS.ResidualFld)
            End If
            ' Line layers receive the flux Q value, and polygon layers receive the cell residual.
            pFeat.Value(iValueLoc) = dValue
            pFeat.Store()

            pFeat = pResultsCursor.NextFeature()
        Loop

        Exit Sub

ErrorHandler:
        WriteErrorMsg(Err.Number, Err.Description, "RestoreAlternativeValues")
        Exit Sub

    End Sub

    'Saves out .sbd file based on Alternative name in TOC
    Sub SaveAlternativeFile(ByRef strFilePath As String, ByRef selectedAlt As String)
        On Error GoTo ErrorHandler
        Dim i As Short
        Dim strAltName As String
        Dim iRecNum As Short
        Dim bolSaveStatus As Boolean
        Dim Layer As Object
        Dim App As Object
        Dim strSplit As Object
        Dim bolOverWrite As MsgBoxResult
        Dim strFileName As String
        Dim strFilePath_Final As String
        Dim selAlt As SBAS2001.Alternative
        Dim strAltID2 As String

        strAltID2 = String.Empty

        'set current alternative
        For i = 0 To UBound(strAltArray)
            strAltName = strAltArray(i).AltName
            If Trim(strAltName) = Trim(selectedAlt) Then
                strAltID2 = strAltArray(i).ID
                Exit For
            End If
        Next

        selAlt = singletonSBAS.SBAS.SetCurrentAlternative(strAltID2)

        'check to make sure a file path is given
        If Len(strFilePath) = 0 Then
            MsgBox("Select *.sbd file to save.")
            Exit Sub
        End If

        strFilePath_Final = strFilePath
        iRecNum = Len(strFilePath_Final)
        ' The path is upper-cased and always ends in ".sbd". Both "c:\x\alt" and "c:\x\alt.sbd"
        ' become "C:\X\ALT.sbd". A path ending in ".SBD" does not match here and gets ".sbd"
        ' appended.
        If Right(strFilePath_Final, 4) = ".sbd" Then
            strSplit = Split(strFilePath_Final, ".sbd")
            strFilePath_Final = UCase(strSplit(0)) & ".sbd"
        Else
            strFilePath_Final = UCase(strFilePath_Final) & ".sbd"
        End If

        strFileName = strFilePath_Final
        If File_Exists(strFileName, False) = True Then
            bolOverWrite = MsgBox("File of same name already exists.  Overwrite?", MsgBoxStyle.YesNo, "Overwrite")
            ' Declining the overwrite opens the save form so that a different file name can be
            ' chosen.
            If bolOverWrite = MsgBoxResult.Yes Then
                strFilePath_Final = strFileName
            Else
                MsgBox("Alternative not saved.  Please rename Alternative file.", MsgBoxStyle.Critical, "Alternative")
                Dim Newfrm As New frmAltSave
                Newfrm.Show()
                Exit Sub
            End If
        End If

        bolSaveStatus = singletonSBAS.SBAS.SaveData(strFileName)
        If bolSaveStatus = False Then
            MsgBox("Alternative not saved.  The file " & strFileName & " could not be written.", MsgBoxStyle.Critical, "Alternative")
            Exit Sub
        End If

        'Edit SBAS file path
        EditSBASFileAttribute(strAltID2, strFileName)

        Exit Sub
ErrorHandler:
        If Err.Number = 91 Then
            Layer = App.Layer(0)
            Resume Next
        End If
        WriteErrorMsg(Err.Number, Err.Description, "SaveAlternativeFile")
        Exit Sub
    End Sub

    'find the layers for the SBAS and load the appropriate alternative into SBAS2001
    Function FindSBASLayer_LoadAlt(ByRef pMap As IMap)

        On Error GoTo ErrorHandler

        Dim iLayerNum As Short
        Dim iSubLayers As Short
        Dim iSBASLayer As Short
        Dim i As Short
        Dim pGroupLayerCheck As IGroupLayer
        Dim pCompLayer As ICompositeLayer
        Dim pLayer_SF As ILayer
        Dim pFeatLayer As IFeatureLayer
        Dim pFCursor As IFeatureCursor
        Dim strAltName As String
        Dim pFClass As IFeatureClass
        Dim pFeat As IFeature
        Dim pFields As IFields

        FindSBASLayer_LoadAlt = Nothing

        'check for an SBAS layer in the TOC
        For iLayerNum = 0 To pMap.LayerCount - 1
            'check for sbas layer within group layer
            If TypeOf pMap.Layer(iLayerNum) Is IGroupLayer Then

                pGroupLayerCheck = pMap.Layer(iLayerNum)
                pCompLayer = pGroupLayerCheck

                'run through all sub layers of the group layer
                For iSubLayers = 0 To pCompLayer.Count - 1

                    pLayer_SF = pCompLayer.Layer(iSubLayers)

                    'check if layer is part of SBAS
                    If Check_IsSBASLayer(iLayerNum, True, iSubLayers) = True Then

                        'take 1st SBAS layer and load alternative
                        If singletonSBAS.SBAS.GetNumberAlternatives = 0 Then
                            'load alternative name into array of names from SBAS
                            If LoadAltByLayer(pMap, iLayerNum, True, iSubLayers) = True Then
                                iSBASLayer = iSBASLayer + 1
                            End If
                        Else
                            'if the alternative name has already been processed, then pass on this layer and move on
                            pLayer_SF = pCompLayer.Layer(iSubLayers)
                            pFeatLayer = pLayer_SF
                            pFClass = pFeatLayer.FeatureClass
                            pFCursor = pFClass.Search(Nothing, False)
                            pFeat = pFCursor.NextFeature()
                            pFields = pFClass.Fields

                            i = pFCursor.FindField(singletonSBAS.AltNameFld)
                            If i = -1 Then
                                i = pFCursor.FindField(singletonSBAS.AltNameFldPC)
                            End If
                            strAltName = pFeat.Value(i)

                            iSBASLayer = iSBASLayer + 1


                            If CheckDupAlt(strAltName) = False Then
                                'if the alternative is not loaded, then load it
                                'take 1st SBAS layer and load alternative
                                'load alternative name into array of names from SBAS
                                If LoadAltByLayer(pMap, iLayerNum, True, iSubLayers) = True Then
                                End If
                            End If
                        End If
                    End If
                Next
            Else  'layer is a feature layer, not a group layer

                'check if layer is part of SBAS
                If Check_IsSBASLayer(iLayerNum, False, 0) = True Then

                    'take 1st SBAS layer and load alternative
                    If singletonSBAS.SBAS.GetNumberAlternatives = 0 Then

                        'load alternative name into array of names from SBAS
                        If LoadAltByLayer(pMap, iLayerNum, False, 0) Then
                            iSBASLayer = iSBASLayer + 1
                        End If
                    Else
                        'if the alternative name has already been processed, then pass on this layer and move on
                        pLayer_SF = pMap.Layer(iLayerNum)
                        pFeatLayer = pLayer_SF
                        pFClass = pFeatLayer.FeatureClass
                        pFCursor = pFClass.Search(Nothing, False)
                        pFeat = pFCursor.NextFeature()
                        ' A layer without features is skipped.
                        If pFeat Is Nothing Then
                            GoTo SkipNext
                        End If
                        pFields = pFClass.Fields

                        i = pFCursor.FindField(singletonSBAS.AltNameFld)
                        If i = -1 Then
                            i = pFCursor.FindField(singletonSBAS.AltNameFldPC)
                        End If
                        strAltName = pFeat.Value(i)

                        iSBASLayer = iSBASLayer + 1


                        If CheckDupAlt(strAltName) = False Then
                            'if the alternative is not loaded, then load it
                            'take 1st SBAS layer and load alternative

                            'load alternative name into array of names from SBAS

                            If LoadAltByLayer(pMap, iLayerNum, False, 0) Then
                            End If
                        End If
                    End If
SkipNext:
                End If
            End If
        Next

        ' RecreateAlt is set by RecreateAlternative.
        If iSBASLayer = 0 And singletonSBAS.RecreateAlt = False Then
            Exit Function

        End If


        Exit Function

ErrorHandler:
        ' Type-mismatch errors (13) end the search without a message.
        If Err.Number <> 13 Then
            WriteErrorMsg(Err.Number, Err.Description, "FindSBASLayer_LoadAlt")
        End If
        Exit Function

    End Function

    'Check to see if the alternative array has been filled
    Function CheckAltArray() As Boolean
        ' UBound on an array that was never dimensioned raises error 9. That is how an unfilled
        ' list is detected here.
        On Error Resume Next
        Dim i As Integer
        i = UBound(strAltArray)
        If Err.Number = 9 Then
            Return False
        Else
            Return True
        End If
    End Function

    'load the Alternative if layer is found in the TOC
    Function LoadAltByLayer(ByRef pMap As IMap, ByRef i As Short, ByRef bolGrouplayer As Boolean, Optional ByRef iSublayerid As Short = 0) As Boolean
        On Error GoTo ErrorHandler

        Dim strFilePath As String
        Dim iFieldLoc As Short
        Dim bolLoadInstance As Boolean
        Dim bolRebuildAlt As MsgBoxResult
        Dim pFCursor As IFeatureCursor
        Dim pFClass As IFeatureClass
        Dim pLayer_SF As ILayer
        Dim pFeatLayer As IFeatureLayer
        Dim pFeat As IFeature
        Dim strFeatname As String
        Dim strSBASComment As String
        Dim pCompLayer As ICompositeLayer
        Dim pSubLayer As ILayer
        Dim iRecNum As Short


        Dim frmAltLoad As New frmAltLoad

        'set default attributes
        singletonSBAS.SetDefaultAttributes()

        'need to find file path of layer
        pLayer_SF = pMap.Layer(i)

        If bolGrouplayer = True Then
            pCompLayer = pLayer_SF
            pSubLayer = pCompLayer.Layer(iSublayerid)
            pLayer_SF = pSubLayer
        End If
        pFeatLayer = pLayer_SF
        pFClass = pFeatLayer.FeatureClass
        pFCursor = pFClass.Search(Nothing, False)
        pFeat = pFCursor.NextFeature()
        ' SBASFld holds the path of the alternative's .sbd file.
        iFieldLoc = pFCursor.FindField(singletonSBAS.SBASFld)

        strFeatname = pFeat.Value(pFCursor.FindField(singletonSBAS.AltNameFld))
        strSBASComment = pFeat.Value(pFCursor.FindField(singletonSBAS.SBASFld))

        If pFeat Is Nothing Then
            Return False

        End If

        'get file path from layer

        strFilePath = pFeat.Value(iFieldLoc)


        'check to see if the file exists
        If File_Exists(strFilePath, False) = True Then
            'if file exists, then load into SBAS
            bolLoadInstance = singletonSBAS.SBAS.LoadData(strFilePath)

            If bolLoadInstance = False Then
                MsgBox("Error Loading Alternative", MsgBoxStyle.Critical, "SBAS-A")
                Exit Function
            End If
        Else  'if not, open form
            ' A missing file is recorded in ErrorAlt and frmAltLoad is shown so the user can
            ' locate it; the function then returns False.
            singletonSBAS.ErrorAlt = strFilePath
            frmAltLoad.Show()
            Exit Function
        End If

        'Load alternative into array of names used to populate alternatives
        'Load only if the Alt file exists
        If String.IsNullOrEmpty(strFilePath) = False Then
            If bolLoadInstance = True Then
                MsgBox("Alternative: " & UCase(pFeat.Value(pFCursor.FindField(singletonSBAS.AltNameFld))) & ", from " & strFilePath & vbNewLine & "has successfully loaded for layer: " & UCase(pLayer_SF.Name) & ".", MsgBoxStyle.Information, "Alternative Loaded")

                ' Only after a successful load are the feature's alternative ID and name added to
                ' strAltArray. Any rename from LoadAltArray happens there.
                LoadAltArray(pFeat.Value(pFCursor.FindField(singletonSBAS.AltIDFld)), pFeat.Value(pFCursor.FindField(singletonSBAS.AltNameFld)))

                iRecNum = GetRecNumofAlt(pFeat.Value(pFCursor.FindField(singletonSBAS.AltNameFld)))

                Return True

            Else  'if the SBAS file didn't load, then reset attributes to '0'
                bolRebuildAlt = MsgBox("Alternative: " & UCase(pFeat.Value(pFCursor.FindField(singletonSBAS.AltNameFld))) & ", cannot be found or is not compatible with this version of SBAS-A." & vbNewLine & _
                                        "The alternative must be SAVED for layer: " & UCase(pLayer_SF.Name) & vbNewLine & vbNewLine & _
                                        "Would you like to recreate an alternative file for the SBAS layers in the Table of Contents?" & vbNewLine & _
                                        "All SBAS values in the attribute table will be reset to '0'.", MsgBoxStyle.YesNo, "Corrupt Alternative File")

                If bolRebuildAlt = MsgBoxResult.Yes Then
                    strFeatname = pFeat.Value(pFCursor.FindField(singletonSBAS.AltNameFld))
                    ' The user is asked repeatedly until a non-empty name is given.
                    Do Until strFeatname <> ""
                        strFeatname = InputBox("Please enter name for Alternative.", "Enter Alternative Name", "Alternative1")

                    Loop


                    ' RecreateAlternative only shows a form, so False is returned and no
                    ' alternative is added to strAltArray here.
                    RecreateAlternative(strFeatname, pFeatLayer)

                    Return False
                End If
            End If
        Else  'if the strFilePath is empty then
            'rebuild file with user input
            'if the SBAS file didn't load, then reset attributes to '0'
            bolRebuildAlt = MsgBox("Sorry, the alternative for layer, " & pFeatLayer.Name & ", did not save correctly, therefore it cannot be loaded." & vbNewLine & _
                                    "Would you like to recreate an alternative file for the SBAS layers in the Table of Contents?" & vbNewLine & vbNewLine & _
                                    "All SBAS values in the attribute table will be reset to '0'.", MsgBoxStyle.YesNo, "Load Error")

            If bolRebuildAlt = MsgBoxResult.Yes Then
                strFeatname = pFeat.Value(pFCursor.FindField(singletonSBAS.AltNameFld))
                Do Until strFeatname <> ""
                    strFeatname = InputBox("Please enter name for Alternative.", "Enter Alternative Name", "Alternative1")

                Loop


                RecreateAlternative(strFeatname, pFeatLayer)

                Return False
            End If
        End If

        Return False

ErrorHandler:
        ' This error code is taken to mean the SBAS file location field is missing, as the message
        ' states. The field interchange form is opened so the user can set the field.
        If Err.Number = -2147467261 Then
            MsgBox("Field Attribute for SBAS File Location Not Found." & vbNewLine & "Please set field interchange properties and try again.", MsgBoxStyle.Critical, "Field Not Found")
            Dim newfrm As New frmFieldInterchange()
            newfrm.Show()
            Exit Function
        End If
        WriteErrorMsg(Err.Number, Err.Description, "LoadAltbyLayer")
        Exit Function

    End Function

    Sub RecreateAlternative(ByRef strAltName As String, ByRef pFeatLayer As IFeatureLayer)
        On Error GoTo ErrorHandler

        ' The flag is set before the form opens. FindSBASLayer_LoadAlt reads it afterwards.
        singletonSBAS.RecreateAlt = True
        With New frmAltRecreate
            .FormAltName = strAltName
            .FormLayerName = pFeatLayer.Name
            .Show()
        End With

        Exit Sub

ErrorHandler:
        WriteErrorMsg(Err.Number, Err.Description, "RecreateAlternative")
        Exit Sub

    End Sub

    Sub AutoSaveAlternative(ByRef strAltID As String)
        ' With no saved path, the save form asks for one. Otherwise the existing path is written
        ' to the layer attribute again.
        If singletonSBAS.SaveAltPathFileName = "" Then
            Dim newFrm As New frmAltSave
            newFrm.Show()
        Else
            EditSBASFileAttribute(strAltID, singletonSBAS.SaveAltPathFileName)
        End If
    End Sub

    ''' <summary>
    ''' One entry in strAltArray. RecCount is set to UBound + 1 when the record is written. Slot 0
    ''' with RecCount 0 means the list is empty.
    ''' </summary>
    Structure AlternativeRecord
        Public ID As String
        Public AltName As String
        Public RecCount As Short
    End Structure

End Module
