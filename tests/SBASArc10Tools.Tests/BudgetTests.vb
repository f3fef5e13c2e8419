Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports NetTopologySuite.IO.Esri
Imports SBAS_Arc10_Tools
Imports Xunit

''' <summary>
''' The tests build budget layers through the add-in's commands, by converting graphics or appending
''' them to a layer, and then check the shapefile on disk, the engine's cells and fluxes, the
''' layer's rendering and the map's state.
''' </summary>
Public Class BudgetTests
    Inherits AddInTest

    ''' <summary>
    ''' Two adjacent 10 by 10 squares that share the edge x = 10.
    ''' </summary>
    Const A = "POLYGON((0 0,10 0,10 10,0 10,0 0))", B = "POLYGON((10 0,20 0,20 10,10 10,10 0))"

    ''' <summary>The features as written to the shapefile, read back through NetTopologySuite.</summary>
    Private Shared Function Read(path As String) As NetTopologySuite.Features.Feature()
        Return Shapefile.ReadAllFeatures(path)
    End Function

    <Fact>
    Public Sub ConvertPolygonGraphicsMakesACellLayerWithNewCellsOfANewAlternative()
        Dim folder = DataFolder()
        Dim layer = Budget.Cells(folder, "CELLS", A, B)

        ' With no alternative in the engine, the first prompt asks for the new alternative's name,
        ' which Budget.Cells answers with "ALT".
        Assert.Equal("Enter the name of the new alternative", Dialogs.Seen(0))
        ' The last entry in the session list is the alternative just created.
        Dim alt = Singleton.SBAS.GetAlternative(modAlternatives.strAltArray.Last().ID)
        Assert.Equal("ALT", alt.Label)
        Dim rows = Read(IO.Path.Combine(folder, "CELLS.shp"))
        ' Names are the layer's file name with a counter starting at 1, and each square's area is
        ' 10 × 10 = 100.
        Assert.Equal({"CELLS_1", "CELLS_2"}, rows.Select(Function(r) CStr(r.Attributes("NAME")).Trim()))
        Assert.Equal({100.0, 100.0}, rows.Select(Function(r) r.Geometry.Area))
        For Each r In rows
            Assert.Equal(alt.Id, r.Attributes("ALT_ID"))
            Assert.Equal("ALT", r.Attributes("ALT_NAME"))
            Assert.Equal(CStr(r.Attributes("NAME")).Trim(), alt.GetCell(CStr(r.Attributes("ID"))).Label)
        Next
        ' one placement and one removal each: the engine's saved text lists one entry of each
        Dim sbd = IO.Path.Combine(folder, "CHECK.SBD")
        Singleton.SBAS.SaveData(sbd)
        ' Of each line that starts with C, the fifth and sixth tab-separated fields must both read
        ' 0.
        Assert.All(IO.File.ReadAllLines(sbd).Where(Function(l) l.StartsWith("C")), Sub(l) Assert.Equal({"0", "0"}, l.Split(CChar(vbTab)).Skip(4).Take(2)))
        Assert.Same(layer, Host.Map.Layer(0))
        Assert.Equal("CELLS (Littoral Cell)", layer.Name)
        ' The new layer is on top, carries its type in its name and is classed into loss, balance
        ' and gain.
        Assert.Equal({"Cell Loss", "Cell Balance", "Cell Gain"}, DirectCast(DirectCast(layer, IGeoFeatureLayer).Renderer, ClassBreaksRenderer).Label)
        Assert.Empty(Host.Map.Elements)
        ' Converting removes the graphics and zooms to both squares together, 0 to 20 across by 0
        ' to 10 up.
        Assert.Equal({0.0, 0.0, 20.0, 10.0}, {Host.Map.Extent.XMin, Host.Map.Extent.YMin, Host.Map.Extent.XMax, Host.Map.Extent.YMax})
    End Sub

    <Fact>
    Public Sub ConvertPolylineGraphicsMakesAFluxLayerWithNewFluxesAndArrows()
        Dim folder = DataFolder()
        Dim layer = Budget.Fluxes(folder, "FLUXES", "LINESTRING(5 5,15 5)", "LINESTRING(15 8,5 8)")

        Dim alt = Singleton.SBAS.GetAlternative(modAlternatives.strAltArray.Last().ID)
        Dim rows = Read(IO.Path.Combine(folder, "FLUXES.shp"))
        Assert.Equal({"FLUXES_1", "FLUXES_2"}, rows.Select(Function(r) CStr(r.Attributes("NAME")).Trim()))
        ' Both lines are 10 long, (5,5) to (15,5) and (15,8) to (5,8), so drawing direction does
        ' not affect length.
        Assert.Equal({10.0, 10.0}, rows.Select(Function(r) r.Geometry.Length))
        Assert.All(rows, Sub(r) Assert.Equal(CStr(r.Attributes("NAME")).Trim(), alt.GetFlux(CStr(r.Attributes("ID"))).Label))
        Assert.All(rows, Sub(r) Assert.Equal(alt.Id, r.Attributes("ALT_ID")))
        Assert.Equal("FLUXES (Flux)", layer.Name)
        Dim arrow = StyleStore.Items("Line Symbols", "ESRI.Style", "arrowend").Next().Item
        ' The renderer must hold the very arrowend symbol object from the style store, not an
        ' equal copy.
        Assert.Same(arrow, DirectCast(DirectCast(layer, IGeoFeatureLayer).Renderer, SimpleRenderer).Symbol)
    End Sub

    <Fact>
    Public Sub MacroOptionMakesAParentCellOverBothMicroCells()
        Dim folder = DataFolder()
        Dim micro = Budget.Cells(folder, "CELLS", A, B)
        ' A square from (-1,-1) to (21,11) covers both micro cells, A and B.
        Host.AddGraphic("POLYGON((-1 -1,21 -1,21 11,-1 11,-1 -1))")
        ' Passing micro.Name chooses the Macro option with CELLS as the related layer. No name
        ' prompt is queued because ALT already exists.
        Click(Of ConvertGraphicsToLayer)(Budget.NewBudget(IO.Path.Combine(folder, "MACRO.shp"), micro.Name))

        Assert.Contains(Dialogs.Seen, Function(m) m.StartsWith("Macro Budget Successfully Created!"))
        Dim layer = Host.Map.Layer(0)
        Assert.Equal("MACRO (Macro Budget Cell)", layer.Name)
        Dim alt = Singleton.SBAS.GetAlternative(modAlternatives.strAltArray.Last().ID)
        Dim parent = alt.GetCell(CStr(Read(IO.Path.Combine(folder, "MACRO.shp")).Single().Attributes("ID")))
        Assert.True(parent.IsParentCell)
        ' The macro cell is a parent in the engine, and every micro cell it covers is marked
        ' collapsed.
        Assert.All(Read(IO.Path.Combine(folder, "CELLS.shp")), Sub(r) Assert.True(alt.GetCell(CStr(r.Attributes("ID"))).IsCollapsedCell))
    End Sub

    <Fact>
    Public Sub AddGraphicsAppendsNewCellsAndNewFluxesToTheSelectedLayers()
        Dim folder = DataFolder()
        Dim cells = Budget.Cells(folder, "CELLS", A)
        Dim fluxes = Budget.Fluxes(folder, "FLUXES", "LINESTRING(5 5,15 5)")
        Dim alt = Singleton.SBAS.GetAlternative(modAlternatives.strAltArray.Last().ID)
        ' One pass appends two cells and one pass appends two fluxes, each to a layer that holds
        ' one feature.
        For Each job In {New With {.Layer = cells, .File = "CELLS", .Wkts = {B, "POLYGON((20 0,30 0,30 10,20 10,20 0))"}},
                         New With {.Layer = fluxes, .File = "FLUXES", .Wkts = {"LINESTRING(15 5,25 5)", "LINESTRING(25 8,15 8)"}}}
            Host.SelectLayer(job.Layer)
            For Each w In job.Wkts : Host.AddGraphic(w) : Next
            Host.SelectAllGraphics()
            Click(Of AddGraphics)()
            Dim f = Dialogs.OpenForm(Of frmAddCells)()
            ' The budget chosen in frmAddCells is the same layer that is selected in the table of
            ' contents.
            f.cmbBudget.Text = job.Layer.Name
            Dialogs.Click(f, "btnAdd")

            Dim rows = Read(IO.Path.Combine(folder, job.File & ".shp"))
            ' The counter continues from _1 to _3, and all three IDs differ, so the added features
            ' do not reuse the first one's ID.
            Assert.Equal({"_1", "_2", "_3"}.Select(Function(n) job.File & n), rows.Select(Function(r) CStr(r.Attributes("NAME")).Trim()))
            Assert.Equal(3, rows.Select(Function(r) r.Attributes("ID")).Distinct().Count())
            For Each r In rows
                Assert.Equal(alt.Id, r.Attributes("ALT_ID"))
                Assert.Equal("ALT", r.Attributes("ALT_NAME"))
                Dim id = CStr(r.Attributes("ID"))
                Assert.NotNull(If(job.Layer Is cells, CObj(alt.GetCell(id)), alt.GetFlux(id)))
            Next
            Assert.Empty(Host.Map.Elements)
            ' Adding removes the graphics and leaves no edit session open.
            Assert.NotEqual(ESRI.ArcGIS.Editor.esriEditState.esriStateEditing, Host.Application.Editor.EditState)
        Next
    End Sub

    <Fact>
    Public Sub NoGraphicOrNoLayerSelectedIsToldAndNothingIsMade()
        Click(Of ConvertGraphicsToLayer)()
        Click(Of AddGraphics)()
        ' With no graphics, both commands refuse, and no alternative is created because no prompt
        ' was answered.
        Assert.Equal(0, Singleton.SBAS.GetNumberAlternatives())
        Dim folder = DataFolder()
        Host.SelectLayer(Budget.Cells(folder, "CELLS", A))
        ' B is added but its selection is cleared, so a layer is now selected yet no graphic is.
        Host.AddGraphic(B) : Host.ClearGraphicSelection()
        Click(Of AddGraphics)()

        Dim none = "This command requires one or more graphics to be selected in the data frame."
        ' The filter keeps three refusals in order: no graphic, no layer selected, and no graphic
        ' again.
        Assert.Equal({none, "Please select a layer in the Table of Contents.", none}, Dialogs.Seen.Where(Function(m) m = none OrElse m.StartsWith("Please select a layer")))
        Assert.Single(Read(IO.Path.Combine(folder, "CELLS.shp")))
        ' CELLS still holds its single feature, and frmAddCells never opened.
        Assert.Null(Dialogs.OpenForm(Of frmAddCells)())
    End Sub

    <Fact>
    Public Sub CreateWithNoPathOrWithMixedGraphicsIsToldAndMakesNoLayer()
        ' The path box is read-only and shows the working directory: emptied here, as the check is written for.
        Dim noPath As Action(Of Form) = Sub(f) f.BeginInvoke(Sub()
                                                                 DirectCast(f, frmNewBudget).tbFileName.Text = ""
                                                                 ' Create with the empty path shows the message, and
                                                                 ' Cancel then closes the form without making a
                                                                 ' layer.
                                                                 Dialogs.Click(f, "Create New Layer")
                                                                 Dialogs.Click(f, "Cancel")
                                                                 f.Dispose()
                                                             End Sub)
        Host.AddGraphic(A)
        Click(Of ConvertGraphicsToLayer)(Dialogs.Type("ALT"), noPath)
        Assert.Contains("Please select a path and name for the new data layer.", Dialogs.Seen)
        Host.AddGraphic("LINESTRING(5 5,15 5)")
        Host.SelectAllGraphics()
        Dim folder = DataFolder()
        ' A polygon and a line are selected together. The OK press is queued ahead of the budget
        ' form's answer.
        Click(Of ConvertGraphicsToLayer)(Dialogs.Press("OK"), Budget.NewBudget(IO.Path.Combine(folder, "MIXED.shp")))

        Assert.Contains(Dialogs.Seen, Function(m) m.StartsWith("2 Different types of graphics (polygons and polylines)"))
        Assert.Equal(0, Host.Map.LayerCount)
        ' Mixed graphic types are refused: no layer reaches the map and nothing is written to the
        ' folder.
        Assert.Empty(IO.Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub BrowseCancelledKeepsThePathShown()
        Dim shown As String = Nothing, afterCancel As String = Nothing, failure As Exception = Nothing
        Host.AddGraphic(A)
        Click(Of ConvertGraphicsToLayer)(Dialogs.Type("ALT"),
                                         Sub(f) f.BeginInvoke(Sub()
                                                                  ' The path box is read as the form opens and must
                                                                  ' not be empty.
                                                                  shown = DirectCast(f, frmNewBudget).tbFileName.Text
                                                                  Dialogs.Answer(Dialogs.Press("Cancel"))
                                                                  ' An exception from Browse is caught inside the
                                                                  ' callback and checked once the command has
                                                                  ' returned.
                                                                  Try : Dialogs.Click(f, "Browse ...") : Catch ex As Exception : failure = ex : End Try
                                                                  afterCancel = DirectCast(f, frmNewBudget).tbFileName.Text
                                                                  Dialogs.Click(f, "Cancel")
                                                                  f.Dispose()
                                                              End Sub))

        Assert.Null(failure)
        Assert.NotEmpty(shown)
        Assert.Equal(shown, afterCancel)
    End Sub

    <Fact>
    Public Sub AddGraphicsToAMacroLayerOffersTheMicroCellLayersWhateverOtherLayersTheMapHas()
        Dim folder = DataFolder()
        ' The flux layer is made first so the map holds a layer that is not a cell layer.
        Budget.Fluxes(folder, "FLUXES", "LINESTRING(5 5,15 5)")
        Dim micro = Budget.Cells(folder, "CELLS", A, B)
        Host.AddGraphic("POLYGON((-1 -1,21 -1,21 11,-1 11,-1 -1))")
        Click(Of ConvertGraphicsToLayer)(Budget.NewBudget(IO.Path.Combine(folder, "MACRO.shp"), micro.Name))
        Dim macro = Host.Map.Layer(0)
        Host.AddGraphic("POLYGON((20 0,30 0,30 10,20 10,20 0))")
        Host.SelectLayer(macro)
        Click(Of AddGraphics)()
        Dim f = Dialogs.OpenForm(Of frmAddCells)()
        f.cmbBudget.Text = macro.Name

        ' Only the micro cell layer is offered as a child, not the flux layer or the macro layer
        ' itself, and the list is enabled.
        Assert.Equal({micro.Name}, f.cmbChildLayers.Items.Cast(Of String)())
        Assert.True(f.cmbChildLayers.Enabled)
    End Sub

    <Fact>
    Public Sub AGraphicThatFailsToConvertIsPassedOverAndTheEditSessionCanBeStopped()
        Dim folder = DataFolder()
        Dim cells = Budget.Cells(folder, "CELLS", A)
        ' The group is added on top, so map layer 0 is a group layer.
        Host.Map.AddLayer(New GroupLayer With {.Name = "GROUP"})
        Host.AddGraphic(B)
        ' as frmAddCells does, but with no layer given: map layer 0, a group, is no feature layer
        modAddGraphic2Shape.StartEditing(cells)
        ' B fails to convert here, and the call must pass over it without throwing.
        Assert.Null(Record.Exception(Sub() modAddGraphic2Shape.AddGraphic2CurrentLayer(False)))
        modAddGraphic2Shape.StopEditing()

        ' StopEditing still ends the session after the failed conversion.
        Assert.NotEqual(ESRI.ArcGIS.Editor.esriEditState.esriStateEditing, Host.Application.Editor.EditState)
    End Sub

    <Fact>
    Public Sub EditValuesMakesEveryFeatureLayerSelectableAgainPastAGroupedNonFeatureLayer()
        Dim folder = DataFolder()
        Dim cells = Budget.Cells(folder, "CELLS", A)
        Dim other As New FeatureLayer With {.Name = "BASE MAP"}
        Dim group As New GroupLayer With {.Name = "BASE"}
        group.Add(New GroupLayer With {.Name = "IMAGERY"})
        group.Add(other)
        ' The BASE group holds a nested group before the feature layer, so the walk must pass a
        ' non-feature layer to reach BASE MAP.
        Host.Map.AddLayer(group)
        Host.SelectLayer(cells)
        Host.SelectFeatures("")
        Click(Of EdiValues)(Dialogs.Press("OK"))

        Assert.True(other.Selectable)
        ' The grouped feature layer ends up selectable, and no error message names
        ' SetSelectableAllLayers, which WriteErrorMsg would put last.
        Assert.DoesNotContain(Dialogs.Seen, Function(m) m.EndsWith("SetSelectableAllLayers"))
    End Sub

    <Fact>
    Public Sub DeleteExistingShapefileDeletesACellShapefile()
        Dim folder = DataFolder()
        Budget.Cells(folder, "CELLS", A)
        ' Takes the folder and the file name separately, and only the .shp file's absence is
        ' checked.
        modCommon.DeleteExistingShapefile(folder, "CELLS.shp")

        Assert.False(IO.File.Exists(IO.Path.Combine(folder, "CELLS.shp")))
    End Sub
End Class
