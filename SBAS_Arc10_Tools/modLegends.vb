' Styles layers of the ArcMap focus map by assigning renderers: cell polygons get a three-class
' breaks renderer on the residual field, flux lines get a black "Arrow at End" line symbol, and a
' confidence layer gets a unique-value renderer drawing coloured outlines. LoadLegends,
' ApplyCellLegend_Apply and ApplyFluxLegend walk the top-level layers and one level of group-layer
' children, and pass the map index, a group flag and a child index to the Check_Is* tests to pick
' what to style. Module-level fields such as pMap, pLayer, pDoc and pFeatLayer are shared and
' overwritten by these routines, so their values after a call reflect the last layer handled. The
' singleton form supplies the application, the document and the residual and confidence field
' names.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.CartoUI
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports System.Environment
Imports System.Object
Imports ESRI.ArcGIS.esriSystem
Imports AxSBAS2001
Imports SBAS2001
Imports System.Math
Module modLegends


    Dim pAppROT As ESRI.ArcGIS.Framework.AppROT
    Dim pApp As ESRI.ArcGIS.Framework.IApplication
    Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Dim pMap As ESRI.ArcGIS.Carto.IMap
    Dim pLayer As ESRI.ArcGIS.Carto.ILayer
    Dim strLayer As String
    Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
    Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
    Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pFeatSelection As ESRI.ArcGIS.Carto.IFeatureSelection
    Dim pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
    Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
    Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor

    Dim status As Boolean
    Dim result As Short

    Dim i As Short

    ''' <summary>
    ''' Created once when the module is first used; every routine here reads App, Doc, ResidualFld
    ''' or ConfidenceFld from this one instance.
    ''' </summary>
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()
    Dim pMxDoc As IMxDocument
    Dim pMxApp As IMxApplication
    Dim pGeoFLayer As IGeoFeatureLayer
    Dim pSDisplay As IScreenDisplay
    Dim pFLayer As IFeatureLayer

    ''' <summary>
    ''' Has no On Error handler, so a failed cast of a layer to IFeatureLayer propagates to the
    ''' caller, while the routines it calls trap their own errors. Its local i and j hide the module
    ''' fields of the same names.
    ''' </summary>
    Public Sub LoadLegends(ByRef pMap As IMap)


        Dim i As Short
        Dim j As Integer


        For j = 0 To pMap.LayerCount - 1

            ' Only one level of grouping is examined; a group nested inside a group is handed to
            ' the checks as an ordinary child index.
            If TypeOf pMap.Layer(j) Is ESRI.ArcGIS.Carto.IGroupLayer Then
                Dim pGpLay As IGroupLayer = pMap.Layer(j)
                Dim pCompLay As ICompositeLayer = pGpLay
                For i = 0 To pCompLay.Count - 1
                    Dim pLay As ILayer
                    pLay = pCompLay.Layer(i)
                    ' The cell test is made before the flux test, so a layer passing both is
                    ' styled as a cell layer only.
                    If Check_IsSBASLayer(j, True, i) Then
                        If Check_IsCellLayer(j, True, i) Then
                            ApplyCellLegend(pLay)
                        ElseIf Check_IsFluxLayer(j, True, i) Then
                            Dim pFLayer As IFeatureLayer
                            pFLayer = pLay
                            ArrowAtEnd(pFLayer)
                        End If
                    End If
                Next
            Else
                If Check_IsSBASLayer(j, False, 0) Then
                    If Check_IsCellLayer(j, False, 0) Then
                        Dim pLay As ILayer = pMap.Layer(j)
                        ApplyCellLegend(pLay)
                    ElseIf Check_IsFluxLayer(j, False, 0) Then
                        Dim pFLayer As IFeatureLayer = pMap.Layer(j)
                        ArrowAtEnd(pFLayer)
                    End If
                End If
            End If

        Next


    End Sub


    ''' <summary>
    ''' Finds the "Arrow at End" symbol in the ESRI style, makes it a 2-point black line in a simple
    ''' renderer, assigns that renderer to the layer and draws it at once. It also resets the module
    ''' fields pApp, pMxDoc, pMap, pGeoFLayer, pMxApp and pSDisplay.
    ''' </summary>
    Public Sub ArrowAtEnd(ByRef pFLayer As IFeatureLayer)
        On Error GoTo L0

        'set up Map 2
        pApp = singletonSBAS.App
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        pGeoFLayer = pFLayer
        pMxApp = pApp
        pSDisplay = pMxApp.Display

        Dim pColor As IColor
        Dim pMultiLayerLineSym As IMultiLayerLineSymbol
        Dim pSimpleRenderer As ISimpleRenderer
        Dim pStyleGallery As IStyleGallery
        Dim pStyleGalleryEnum As IEnumStyleGalleryItem
        Dim pStyleGalleryItem As IStyleGalleryItem
        'Set up a simple renderer and symbol to draw the layer with
        pSimpleRenderer = New SimpleRenderer
        pStyleGallery = pMxDoc.StyleGallery
        ' Arguments are the style class, the style set and the category, so only line symbols in
        ' the arrowend category are enumerated.
        pStyleGalleryEnum = pStyleGallery.Items("line symbols", "ESRI.Style", "arrowend")
        pStyleGalleryItem = pStyleGalleryEnum.Next
        pMultiLayerLineSym = Nothing

        ' The first item named exactly "Arrow at End" wins. If none matches, the symbol stays
        ' Nothing, setting its Width fails, control jumps to L0 and the layer keeps its old
        ' renderer.
        Do While (Not pStyleGalleryItem Is Nothing)
            If pStyleGalleryItem.Name = "Arrow at End" Then
                pMultiLayerLineSym = pStyleGalleryItem.Item
                Exit Do
            End If
            pStyleGalleryItem = pStyleGalleryEnum.Next()
        Loop

        pColor = New RgbColor
        ' ColorTranslator.ToOle yields the OLE colour integer with red in the low byte, which is
        ' the layout the RGB property uses; black gives 0.
        pColor.RGB = ColorTranslator.ToOle(Color.Black)

        pMultiLayerLineSym.Width = 2
        pMultiLayerLineSym.Color = pColor
        pSimpleRenderer.Symbol = pMultiLayerLineSym

        'Draw it
        pGeoFLayer.Renderer = pSimpleRenderer
        ' Paints the geography phase straight onto the screen display; UpdateContents then
        ' refreshes the table of contents and Refresh redraws the whole view.
        pGeoFLayer.Draw(esriDrawPhase.esriDPGeography, pSDisplay, pSDisplay.CancelTracker)
        pMxDoc.UpdateContents()
        pMxDoc.ActiveView.Refresh()

        Exit Sub

L0:
        MsgBox(Err.Number & "  " & Err.Description & " ErrArrowAtEnd")

    End Sub


    ''' <summary>
    ''' Passes every SBAS layer, top-level or one group deep, to ConstructCellLegend, which leaves
    ''' polyline layers unchanged, then refreshes the view once at the end.
    ''' </summary>
    Public Sub ApplyCellLegend_Apply()
        On Error GoTo L0


        pDoc = singletonSBAS.Doc

        pMap = pDoc.FocusMap

        Dim i As Short

        For j As Integer = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(j)

            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                Dim pGpLay As IGroupLayer = pLayer
                Dim pCompLay As ICompositeLayer = pGpLay
                For i = 0 To pCompLay.Count - 1
                    Dim pLay As ILayer
                    pLay = pCompLay.Layer(i)
                    If Check_IsSBASLayer(j, True, i) Then
                        ' The module field pLayer is reused, so after the loop it holds the last
                        ' SBAS layer processed.
                        pLayer = pLay
                        ConstructCellLegend(pMap, pLayer)
                    End If
                Next
            Else
                If Check_IsSBASLayer(j, False, 0) Then
                    pLayer = pMap.Layer(j)
                    ConstructCellLegend(pMap, pLayer)
                End If
            End If

        Next

        pDoc.UpdateContents()
        pDoc.ActiveView.Refresh()

        Exit Sub

L0:
        MsgBox(Err.Number & Err.Description & " ErrApplyCellLegend_Apply")
        Exit Sub


    End Sub

    ''' <summary>
    ''' Builds the same three-class residual renderer as CellRenderer, without colour transparency,
    ''' and assigns it directly to the layer. The geometry of the first feature decides whether the
    ''' layer is skipped; an empty feature class leaves pFeat as Nothing, so reading its Shape fails
    ''' and the error is logged through WriteErrorMsg.
    ''' </summary>
    Public Sub ConstructCellLegend(ByRef pMap As IMap, ByRef pLayer As ILayer)

        Dim i As Integer

        Dim pGeoFLayer As IGeoFeatureLayer
        Dim pFeatLyr As IFeatureLayer
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature


        Dim pFL As Object


        On Error GoTo L0

        pGeoFLayer = pLayer

        pFL = pGeoFLayer.FeatureClass
        pFeatLyr = pLayer
        pFC = pFeatLyr.FeatureClass

        Dim pTbl As ITable
        Dim pCursor1 As ICursor
        Dim pRow1 As IRow
        pTbl = pFC
        pCursor1 = pTbl.Search(Nothing, False)
        pRow1 = pCursor1.NextRow
        pFCur = pFC.Search(Nothing, False)
        pFeat = pFCur.NextFeature

        ' Only the first feature is checked, so the whole layer is judged polyline or not by that
        ' one shape.
        If pFeat.Shape.GeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
            Exit Sub
        End If

        Dim nClassBreaksRenderer As IClassBreaksRenderer
        'Set up the class break renderer
        nClassBreaksRenderer = New ClassBreaksRenderer

        nClassBreaksRenderer.Field = singletonSBAS.ResidualFld
        ' Break values are the upper limits of the classes. For example, a residual of -0.5 is
        ' above -0.9999 and at most 0, so it falls in "Cell Balance", while 3.2 is at most
        ' 100000000 and falls in "Cell Gain".
        nClassBreaksRenderer.BreakCount = 3
        nClassBreaksRenderer.Break(0) = -0.9999
        nClassBreaksRenderer.Break(1) = 0
        nClassBreaksRenderer.Break(2) = 100000000
        nClassBreaksRenderer.Label(0) = "Cell Loss"
        nClassBreaksRenderer.Label(1) = "Cell Balance"
        nClassBreaksRenderer.Label(2) = "Cell Gain"

        Dim pColorStart As IRgbColor
        Dim pColorEnd As IRgbColor
        Dim pAlgColorRamp As IAlgorithmicColorRamp
        'Set up a color ramp (gradient)
        pColorStart = New RgbColor
        pColorStart.RGB = RGB(249, 221, 0) 'yellow
        pColorEnd = New RgbColor
        pColorEnd.RGB = RGB(148, 0, 255)  'purple
        pAlgColorRamp = New AlgorithmicColorRamp
        pAlgColorRamp.Algorithm = esriColorRampAlgorithm.esriHSVAlgorithm
        ' Three ramp colours match the three breaks; the HSV algorithm interpolates hue from the
        ' yellow start to the purple end.
        pAlgColorRamp.Size = 3
        pAlgColorRamp.FromColor = pColorStart
        pAlgColorRamp.ToColor = pColorEnd

        pAlgColorRamp.CreateRamp(True)
        Dim pEnumColors As IEnumColors
        'Get the colors from the ramp
        pEnumColors = pAlgColorRamp.Colors
        pEnumColors.Reset()

        Dim pSimpleFillSym As ISimpleFillSymbol
        ' Exactly three colours are taken from the enumerator, one per break, in ramp order from
        ' yellow to purple.
        For i = 0 To 2
            pSimpleFillSym = New SimpleFillSymbol
            pSimpleFillSym.Color = pEnumColors.Next
            nClassBreaksRenderer.Symbol(i) = pSimpleFillSym
        Next i

        Dim stylegal As IStyleGallery
        Dim gallitems As IEnumStyleGalleryItem
        Dim galitem As IStyleGalleryItem
        Dim ColorFound As Boolean

        'Define the ColorRamp
        stylegal = New StyleGallery
        gallitems = stylegal.Items("Color Ramps", "", "")
        gallitems.Reset()
        ColorFound = False
        galitem = gallitems.Next
        Do While Not ColorFound And Not galitem Is Nothing
            ColorFound = (galitem.Name = "Default_SBASCells")
            galitem = gallitems.Next
        Loop
        If Not ColorFound Then
            galitem = New StyleGalleryItem
            galitem.Name = "Default_SBASCells"
            galitem.Item = pAlgColorRamp
            stylegal.AddItem(galitem)
        End If

        With nClassBreaksRenderer
            Dim pBreaksProps As IClassBreaksUIProperties
            pBreaksProps = nClassBreaksRenderer
            pBreaksProps.ColorRamp = "Default_SBASCells"
            ' These are the lower bounds the class-breaks property page shows for each class; they
            ' are set separately from the Break values above.
            pBreaksProps.LowBreak(0) = -0.0001
            pBreaksProps.LowBreak(1) = 0
            pBreaksProps.LowBreak(2) = 100000000
            pBreaksProps.ShowClassGaps = False
        End With
        pGeoFLayer.Renderer = nClassBreaksRenderer

        Dim pPSGallery As ESRI.ArcGIS.CartoUI.IRendererPropertyPage

        pPSGallery = New ESRI.ArcGIS.CartoUI.GraduatedColorPropertyPage()
        ' Makes the layer properties dialog open on the graduated-colour page that matches this
        ' renderer type.
        pGeoFLayer.RendererPropertyPageClassID = pPSGallery.ClassID

        Exit Sub


L0:
        ' Errors are logged with the routine name rather than shown in a message box.
        Call WriteErrorMsg(CStr(Err.Number), Err.Description, "ConstructCellLegend")

        Exit Sub

    End Sub


    ''' <summary>
    ''' Replaces the layer's renderer with CellRenderer's output and sets the whole layer to 75
    ''' percent transparency. With no layer given, it uses layer 0 of the focus map; because the
    ''' parameter is ByRef, a caller passing a variable that holds Nothing gets that layer back in
    ''' it.
    ''' </summary>
    Public Sub ApplyCellLegend(Optional ByRef pLayer As ILayer = Nothing)

        On Error GoTo L0

        pDoc = singletonSBAS.Doc

        Dim pGeoFLayer As IGeoFeatureLayer
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatLyr As IFeatureLayer

        If pLayer Is Nothing Then
            pLayer = pDoc.ActiveView.FocusMap.Layer(0)
            pGeoFLayer = pLayer
        Else
            pGeoFLayer = pLayer
        End If

        Dim pFL As Object
        pFL = pGeoFLayer.FeatureClass

        ' Layers whose names begin with the ten characters "Confidence" keep their current
        ' renderer. The test runs after the layer has already been cast to IGeoFeatureLayer, so a
        ' layer of another kind fails first and goes to L0.
        If Left(pLayer.Name, 10) = "Confidence" Then
            Exit Sub
        End If


        pGeoFLayer.Renderer = CellRenderer()

        Dim pPSGallery As ESRI.ArcGIS.CartoUI.IRendererPropertyPage

        pPSGallery = New ESRI.ArcGIS.CartoUI.GraduatedColorPropertyPage()
        pGeoFLayer.RendererPropertyPageClassID = pPSGallery.ClassID

        Dim pLayerEff As ILayerEffects
        pLayerEff = pLayer
        ' Layer transparency applies on top of the transparency set on the ramp colours in
        ' CellRenderer.
        pLayerEff.Transparency = 75


        pDoc.UpdateContents()
        pDoc.ActiveView.Refresh()


        Exit Sub


L0:
        Call WriteErrorMsg(CStr(Err.Number), Err.Description, "ApplyCellLegend")

        Exit Sub


    End Sub


    ''' <summary>
    ''' Returns a three-class breaks renderer on the residual field, labelled Cell Loss, Cell
    ''' Balance and Cell Gain and filled from a yellow-to-purple ramp. If any step fails, a message
    ''' is shown and the function returns Nothing, which callers then assign as the renderer.
    ''' </summary>
    Public Function CellRenderer() As IClassBreaksRenderer


        Dim i As Short

        On Error GoTo L0

        Dim nClassBreaksRenderer As IClassBreaksRenderer
        'Set up the class break renderer
        nClassBreaksRenderer = New ClassBreaksRenderer

        nClassBreaksRenderer.Field = singletonSBAS.ResidualFld
        nClassBreaksRenderer.BreakCount = 3
        nClassBreaksRenderer.Break(0) = -0.9999
        nClassBreaksRenderer.Break(1) = 0
        nClassBreaksRenderer.Break(2) = 100000000
        nClassBreaksRenderer.Label(0) = "Cell Loss"
        nClassBreaksRenderer.Label(1) = "Cell Balance"
        nClassBreaksRenderer.Label(2) = "Cell Gain"

        Dim pColorStart As IRgbColor
        Dim pColorEnd As IRgbColor
        Dim pAlgColorRamp As IAlgorithmicColorRamp
        'Set up a color ramp (gradient)
        pColorStart = New RgbColor
        pColorStart.RGB = RGB(249, 221, 0) 'yellow
        ' Unlike ConstructCellLegend, both ramp end colours carry a Transparency value of 125.
        pColorStart.Transparency = 125
        pColorEnd = New RgbColor
        pColorEnd.RGB = RGB(148, 0, 255)  'purple
        pColorEnd.Transparency = 125
        pAlgColorRamp = New AlgorithmicColorRamp
        pAlgColorRamp.Algorithm = esriColorRampAlgorithm.esriHSVAlgorithm
        pAlgColorRamp.Size = 3
        pAlgColorRamp.FromColor = pColorStart
        pAlgColorRamp.ToColor = pColorEnd

        pAlgColorRamp.CreateRamp(True)
        Dim pEnumColors As IEnumColors
        'Get the colors from the ramp
        pEnumColors = pAlgColorRamp.Colors
        pEnumColors.Reset()

        Dim pSimpleFillSym As ISimpleFillSymbol
        For i = 0 To 2
            pSimpleFillSym = New SimpleFillSymbol
            pSimpleFillSym.Color = pEnumColors.Next
            nClassBreaksRenderer.Symbol(i) = pSimpleFillSym
        Next i

        Dim stylegal As IStyleGallery
        Dim gallitems As IEnumStyleGalleryItem
        Dim galitem As IStyleGalleryItem
        Dim ColorFound As Boolean

        'Define the ColorRamp
        stylegal = New StyleGallery
        gallitems = stylegal.Items("Color Ramps", "", "")
        gallitems.Reset()
        ColorFound = False
        galitem = gallitems.Next
        Do While Not ColorFound And Not galitem Is Nothing
            ColorFound = (galitem.Name = "Default_SBASCells")
            galitem = gallitems.Next
        Loop
        If Not ColorFound Then
            galitem = New StyleGalleryItem
            galitem.Name = "Default_SBASCells"
            galitem.Item = pAlgColorRamp
            stylegal.AddItem(galitem)
        End If

        With nClassBreaksRenderer
            Dim pBreaksProps As IClassBreaksUIProperties
            pBreaksProps = nClassBreaksRenderer
            pBreaksProps.ColorRamp = "Default_SBASCells"
            pBreaksProps.LowBreak(0) = -0.0001
            pBreaksProps.LowBreak(1) = 0
            pBreaksProps.LowBreak(2) = 100000000
            pBreaksProps.ShowClassGaps = False
        End With

        CellRenderer = nClassBreaksRenderer

        Exit Function
L0:

        MsgBox(Err.Number & Err.Description & " CellRenderer")

        Exit Function

    End Function
    ''' <summary>
    ''' Gives every flux layer, top-level or one group deep, the arrow symbol through ArrowAtEnd.
    ''' The map comes from GetpMap, and ArrowAtEnd refreshes the view once per layer it styles.
    ''' </summary>
    Public Sub ApplyFluxLegend()
        Dim pGeoFLayer As IGeoFeatureLayer
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatLyr As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFSel As ESRI.ArcGIS.Carto.IFeatureSelection

        On Error GoTo L0

        Dim pFL As Object
        Dim i As Short

        pMap = GetpMap()

        For j As Integer = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(j)

            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                Dim pGpLay As IGroupLayer = pLayer
                Dim pCompLay As ICompositeLayer = pGpLay
                For i = 0 To pCompLay.Count - 1
                    Dim pLay As ILayer
                    pLay = pCompLay.Layer(i)
                    If Check_IsFluxLayer(j, True, i) Then
                        pLayer = pLay
                        ' The module field pFeatLayer is overwritten for each flux layer found.
                        pFeatLayer = pLayer
                        ArrowAtEnd(pFeatLayer)
                    End If
                Next
            Else
                If Check_IsFluxLayer(j, False, 0) Then

                    pFeatLayer = pLayer
                    ArrowAtEnd(pFeatLayer)
                End If
            End If

        Next


        Exit Sub

L0:
        MsgBox(Err.Number & Err.Description & " ApplyFluxLegend")
    End Sub


    ''' <summary>
    ''' Styles the top-level focus-map layer at index iLyr with one outline colour per confidence
    ''' class. The index is read but never changed, even though it is passed ByRef.
    ''' </summary>
    Public Sub ApplyConfidenceLegend(ByRef iLyr As Short)
        On Error GoTo L0


        pApp = singletonSBAS.App
        pDoc = pApp.Document

        Dim pGeoFLayer As IGeoFeatureLayer = pDoc.ActiveView.FocusMap.Layer(iLyr)
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFL As Object
        pFL = pGeoFLayer.FeatureClass
        Dim confidFld As Short

        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        pTable = pFL
        confidFld = pTable.FindField(singletonSBAS.ConfidenceFld)

        Dim pFeatRndr As IUniqueValueRenderer
        ' One field is used for matching. Each AddValue passes the value, the field name as
        ' heading and the outline symbol: High red, Medium orange, Low pink and No Data blue.
        pFeatRndr = New UniqueValueRenderer
        pFeatRndr.FieldCount = 1
        pFeatRndr.Field(0) = singletonSBAS.ConfidenceFld

        ' Add uniques
        ' Initialize new renderer, set up symbol, add it to Unique Values Renderer
        pFeatRndr.AddValue("High", singletonSBAS.ConfidenceFld, GetFillSymbol(RGB(255, 0, 0)))

        pFeatRndr.AddValue("Medium", singletonSBAS.ConfidenceFld, GetFillSymbol(RGB(255, 153, 0)))

        pFeatRndr.AddValue("Low", singletonSBAS.ConfidenceFld, GetFillSymbol(RGB(255, 51, 153)))

        pFeatRndr.AddValue("No Data", singletonSBAS.ConfidenceFld, GetFillSymbol(RGB(0, 0, 255)))
        pGeoFLayer.Renderer = pFeatRndr


        Dim pPSGallery As ESRI.ArcGIS.CartoUI.IRendererPropertyPage

        ' The unique-value page matches this renderer, so the layer properties dialog opens on the
        ' right page.
        pPSGallery = New ESRI.ArcGIS.CartoUI.UniqueValuePropertyPage()

        pGeoFLayer.RendererPropertyPageClassID = pPSGallery.ClassID


        pDoc.UpdateContents()
        pDoc.ActiveView.Refresh()

        Exit Sub

L0:
        MsgBox("ErrApplyConfidenceLegend: " & CStr(Err.Number) & ", " & Err.Description)

    End Sub

    ''' <summary>
    ''' Returns a hollow fill, null fill style, with a 3-point solid outline in the given colour, so
    ''' only polygon boundaries are drawn and features underneath stay visible.
    ''' </summary>
    Private Function GetFillSymbol(ByRef nRGB As Integer) As ISymbol
        Dim pFillSym As ISimpleFillSymbol
        Dim pColor As IColor
        Dim pLineSym As ISimpleLineSymbol

        pFillSym = New SimpleFillSymbol
        pFillSym.Style = esriSimpleFillStyle.esriSFSNull

        pLineSym = New SimpleLineSymbol
        pLineSym.Style = esriSimpleLineStyle.esriSLSSolid
        pLineSym.Width = 3
        pColor = New RgbColor

        ' VB RGB puts red in the low byte, matching ArcObjects. For example, RGB(255, 153, 0) =
        ' 255 + 153 * 256 = 39423.
        pColor.RGB = nRGB
        pLineSym.Color = pColor
        pFillSym.Outline = pLineSym
        GetFillSymbol = pFillSym
    End Function


End Module
