Imports ESRI.ArcGIS.Carto
Imports NetTopologySuite.IO.Esri
Imports SBAS_Arc10_Tools
Imports Xunit

Public Class EditRemoveTests
    Inherits AddInTest

    ''' <summary>
    ''' Three 10 by 10 squares in a row along x: A from 0 to 10, B from 10 to 20 and C from 20 to
    ''' 30.
    ''' </summary>
    Const A = "POLYGON((0 0,10 0,10 10,0 10,0 0))", B = "POLYGON((10 0,20 0,20 10,10 10,10 0))", C = "POLYGON((20 0,30 0,30 10,20 10,20 0))"
    ''' <summary>
    ''' Runs from A's centre (5, 5) to B's centre (15, 5), crossing their shared edge.
    ''' </summary>
    Const AtoB = "LINESTRING(5 5,15 5)"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test writes its shapefiles into its own
    ''' folder.
    ''' </summary>
    Private folder As String = DataFolder()

    ''' <summary>
    ''' Rows come from the .shp on disk, so assertions see what the jobs saved.
    ''' </summary>
    Private Function Rows(name As String) As NetTopologySuite.Features.Feature()
        Return Shapefile.ReadAllFeatures(IO.Path.Combine(folder, name & ".shp"))
    End Function

    Private Shared ReadOnly Property Alt As SBAS2001.Alternative
        Get
            ' The newest entry of strAltArray, fetched from the engine again on every use so that
            ' later edits show.
            Return Singleton.SBAS.GetAlternative(modAlternatives.strAltArray.Last().ID)
        End Get
    End Property

    ''' <summary>The engine's cell dialog answered with dv, placement and removal, then OK.</summary>
    Private Shared Function CellValues(dv As String, placement As String, removal As String) As Action(Of Form)
        Return Sub(f)
                   Dialogs.Find(Of TextBox)(f, "txtDv").Text = dv
                   Dialogs.Find(Of TextBox)(f, "txtPlacement").Text = placement
                   Dialogs.Find(Of TextBox)(f, "txtRemoval").Text = removal
                   Dialogs.Click(f, "OK")
               End Sub
    End Function

    ''' <summary>
    ''' Answers the engine's flux dialog with Q and presses OK.
    ''' </summary>
    Private Shared Function FluxValue(q As String) As Action(Of Form)
        Return Sub(f)
                   Dialogs.Find(Of TextBox)(f, "txtQ").Text = q
                   Dialogs.Click(f, "OK")
               End Sub
    End Function

    Private Shared Sub Pick(layer As ILayer, where As String)
        ' The layer is picked in the table of contents before features are selected. An empty
        ' where clause selects every feature, as the tests using it show with one, two and three
        ' rows.
        Host.SelectLayer(layer)
        Host.SelectFeatures(where)
    End Sub

    ''' <summary>The user's own polygon shapefile &lt;folder&gt;/&lt;name&gt;.shp (made elsewhere) with the given fields, added to the map.</summary>
    Private Function OwnLayer(name As String, wkt As String, attrs As NetTopologySuite.Features.AttributesTable) As IFeatureLayer
        ' The file holds the single feature; AddData puts it at the top of the map, hence
        ' Layer(0).
        Dim path = IO.Path.Combine(folder, name & ".shp")
        Shapefile.WriteAllFeatures({New NetTopologySuite.Features.Feature(New NetTopologySuite.IO.WKTReader().Read(wkt), attrs)}, path)
        Host.AddData({path})
        Return DirectCast(Host.Map.Layer(0), IFeatureLayer)
    End Function

    ''' <summary>The macro layer &lt;folder&gt;/&lt;name&gt;.shp over the given cell layer, made through the add-in's job.</summary>
    Private Function Macro(name As String, cells As ILayer, ParamArray wkts() As String) As ILayer
        ' Each shape is drawn as a graphic and all are selected. The conversion job, answered with
        ' the new path and the cell layer's name, then builds the macro layer on top.
        For Each w In wkts : Host.AddGraphic(w) : Next
        Host.SelectAllGraphics()
        Click(Of ConvertGraphicsToLayer)(Budget.NewBudget(IO.Path.Combine(folder, name & ".shp"), cells.Name))
        Return Host.Map.Layer(0)
    End Function

    <Fact>
    Public Sub EditValuesOnACellWritesTheEngineValuesAndLinksTheFluxToBothCells()
        Dim cells = Budget.Cells(folder, "CELLS", A, B)
        Budget.Fluxes(folder, "FLUXES", AtoB)
        Dim fluxId = CStr(Rows("FLUXES").Single().Attributes("ID"))
        ' Q 100 set in the engine first, so the cells' residuals show the links the edit makes
        Dim status As Short
        ' The engine's flux dialog is answered by the queued FluxValue while EditFluxProps runs.
        Singleton.SBAS.SetCurrentAlternative(Alt.Id)
        Dialogs.Answer(FluxValue("100"))
        Singleton.SBAS.EditFluxProps(fluxId, status)
        ' The renderer is kept so the test can show the edit replaces it.
        Dim legend = DirectCast(cells, IGeoFeatureLayer).Renderer

        Pick(cells, "FID = 0")
        Click(Of EdiValues)(CellValues("10", "50", "5"))

        Dim edited = Rows("CELLS")(0), neighbour = Rows("CELLS")(1)
        ' The residual fits placement − removal − dv − outflow: 50 − 5 − 10 − 100 = −65, where the
        ' 100 leaves through the flux to B.
        Assert.Equal({10.0, 50.0, 5.0, -65.0}, {"DV", "PLACEMENT", "REMOVAL", "RESIDUAL"}.Select(Function(n) CDbl(edited.Attributes(n))))
        Assert.Equal(Alt.GetCell(CStr(edited.Attributes("ID"))).Residual, CDbl(edited.Attributes("RESIDUAL")))
        ' B's only term is the 100 flowing in, so seeing it in both file and engine shows the edit
        ' linked the flux to both cells.
        Assert.Equal(100.0, CDbl(neighbour.Attributes("RESIDUAL")))
        Assert.Equal(100.0, Alt.GetCell(CStr(neighbour.Attributes("ID"))).Residual)
        Assert.NotSame(legend, DirectCast(cells, IGeoFeatureLayer).Renderer)
        Assert.Equal({"Cell Loss", "Cell Balance", "Cell Gain"}, DirectCast(DirectCast(cells, IGeoFeatureLayer).Renderer, ClassBreaksRenderer).Label)
    End Sub

    <Fact>
    Public Sub EditValuesCancelChangesNothingAndNoneOrTwoSelectedAreTold()
        Dim cells = Budget.Cells(folder, "CELLS", A, B)
        Dim fluxes = Budget.Fluxes(folder, "FLUXES", AtoB)
        Pick(cells, "FID = 0")
        ' Typing a value and then pressing Cancel must leave every field and the engine at 0.
        Click(Of EdiValues)(Sub(f)
                                Dialogs.Find(Of TextBox)(f, "txtDv").Text = "10"
                                Dialogs.Click(f, "Cancel")
                            End Sub)
        ' FID 5 matches no row, so no cell is selected and the job says so.
        Pick(cells, "FID = 5")
        Click(Of EdiValues)()
        ' The empty where selects both cells, which the job refuses.
        Pick(cells, "")
        Click(Of EdiValues)()
        ' A flux layer with nothing selected gets its own message and keeps QVALUE at 0.
        Pick(fluxes, "FID = 5")
        Click(Of EdiValues)()

        Assert.All(Rows("CELLS"), Sub(r) Assert.Equal({0.0, 0.0, 0.0, 0.0}, {"DV", "PLACEMENT", "REMOVAL", "RESIDUAL"}.Select(Function(n) CDbl(r.Attributes(n)))))
        Assert.Equal(0.0, Alt.GetCell(CStr(Rows("CELLS")(0).Attributes("ID"))).dv)
        Assert.Contains("Please select a Littoral Cell to edit and try again.", Dialogs.Seen)
        Assert.Contains("More than one Cell feature has been selected.  Please select only 1 feature.", Dialogs.Seen)
        Assert.Contains("Flux Layer Active, but No Flux Selected.  Please select a Flux and try again.", Dialogs.Seen)
        Assert.Equal(0.0, CDbl(Rows("FLUXES").Single().Attributes("QVALUE")))
    End Sub

    <Fact>
    Public Sub EditValuesOnAFluxWritesQAndLinksTheCellsAtItsEnds()
        Budget.Cells(folder, "CELLS", A, B)
        Dim fluxes = Budget.Fluxes(folder, "FLUXES", AtoB)
        ' The layer has one flux, so the empty where selects it.
        Pick(fluxes, "")
        Click(Of EdiValues)(FluxValue("100"))

        Assert.Equal(100.0, CDbl(Rows("FLUXES").Single().Attributes("QVALUE")))
        ' Q 100 from A to B takes 100 from A and adds 100 to B, in the file and the engine alike.
        Assert.Equal({-100.0, 100.0}, Rows("CELLS").Select(Function(r) CDbl(r.Attributes("RESIDUAL"))))
        Assert.Equal({-100.0, 100.0}, Rows("CELLS").Select(Function(r) Alt.GetCell(CStr(r.Attributes("ID"))).Residual))
    End Sub

    <Fact>
    Public Sub RemoveCellsDeletesBothSelectedCellsAndBothSelectedFluxes()
        Dim cells = Budget.Cells(folder, "CELLS", A, B, C)
        ' Three fluxes run A to B, B to C and C back to A along y = 8; FID < 2 picks the first
        ' two.
        Dim fluxes = Budget.Fluxes(folder, "FLUXES", AtoB, "LINESTRING(15 5,25 5)", "LINESTRING(25 8,5 8)")
        ' The same steps run for the cell layer and then the flux layer, with ids read before
        ' removal so the survivor can be named.
        For Each job In {New With {.Layer = cells, .File = "CELLS"}, New With {.Layer = fluxes, .File = "FLUXES"}}
            Dim ids = Rows(job.File).Select(Function(r) CStr(r.Attributes("ID"))).ToArray()
            Pick(job.Layer, "FID < 2")
            ' Removal needs an edit session, as the test without one shows.
            Host.StartEditing()
            ' Each selected row asks for its own confirmation, so two rows take two answers.
            Click(Of RemoveCells)(Dialogs.Press("Yes"), Dialogs.Press("Yes"))

            Assert.Equal({ids(2)}, Rows(job.File).Select(Function(r) CStr(r.Attributes("ID"))))
            ' CObj gives If a common type for a cell and a flux, so both compare with Nothing the
            ' same way.
            Dim inAlt = ids.Select(Function(id) If(job.Layer Is cells, CObj(Alt.GetCell(id)), Alt.GetFlux(id)) IsNot Nothing)
            ' Only the third, unselected feature keeps its record in the alternative.
            Assert.Equal({False, False, True}, inAlt)
        Next
    End Sub

    <Fact>
    Public Sub EditValuesOnAStandAloneShapeCreatesItsCellAndALaterNonBudgetLayerEditsNothing()
        Dim ok As Boolean
        ' The alternative is made in the engine directly. The user's shape carries its id, the ID
        ' NONE and, of the budget fields, only RESIDUAL.
        Dim altId = Singleton.SBAS.CreateAlternative("OWN", ok)
        Dim own = OwnLayer("OWN", A, New NetTopologySuite.Features.AttributesTable From {{"ALT_ID", altId}, {"ID", "NONE"}, {"NAME", "OWNCELL"}, {"RESIDUAL", 0.0}})
        Pick(own, "")
        ' Editing the shape creates its cell in that alternative, labelled with the shape's NAME.
        Click(Of EdiValues)(CellValues("10", "50", "5"))

        ' The ID is read back from the file after the edit, and the engine finds a cell under it.
        Dim id = CStr(Rows("OWN").Single().Attributes("ID"))
        Dim cell = Singleton.SBAS.GetAlternative(altId).GetCell(id)
        Assert.Equal("OWNCELL", cell.Label)
        ' With no fluxes the residual is 50 − 5 − 10 = 35.
        Assert.Equal(35.0, CDbl(Rows("OWN").Single().Attributes("RESIDUAL")))

        ' a layer that is no budget layer, picked after that edit, edits no cell
        Pick(OwnLayer("PLAIN", B, New NetTopologySuite.Features.AttributesTable From {{"NAME", "PLAIN"}}), "")
        ' Messages are counted before the edit so the check below can show that none was added.
        Dim shown = Dialogs.Seen.Count
        Click(Of EdiValues)(CellValues("99", "0", "0"))
        ' PLAIN has no ALT_ID or ID, so the edit changes no cell: the earlier cell keeps dv 10.
        Assert.Equal(10.0, cell.dv)
        Assert.Equal(shown, Dialogs.Seen.Count)
    End Sub

    <Fact>
    Public Sub EditValuesOnAFluxLinksItToTheMacroCellWhenTheUserSaysYes()
        Dim cells = Budget.Cells(folder, "CELLS", A, B, C)
        ' The macro polygon spans x 1 to 19 over parts of A and B. The flux starts at (15, 5)
        ' inside it and ends in C.
        Macro("MACRO", cells, "POLYGON((1 1,19 1,19 9,1 9,1 1))")
        Dim macroId = CStr(Rows("MACRO").Single().Attributes("ID"))
        Dim fluxes = Budget.Fluxes(folder, "FLUXES", "LINESTRING(15 5,25 5)")
        Dim fluxId = CStr(Rows("FLUXES").Single().Attributes("ID"))
        Pick(fluxes, "")
        ' Yes accepts linking the flux to the macro cell, and the next modal form that opens is
        ' cancelled.
        Click(Of EdiValues)(Dialogs.Press("Yes"), Dialogs.Press("Cancel"))

        Assert.Contains(Dialogs.Seen, Function(m) m.StartsWith("An endpoint of the selected Flux interects a Macro Budget Cell."))
        Dim sbd = IO.Path.Combine(folder, "LINKS.SBD")
        Singleton.SBAS.SetCurrentAlternative(Alt.Id)
        ' The link is checked in the saved .SBD text, whose lines are tab-separated. The line with
        ' C first and the macro's id second holds the flux id in its seventh column.
        Singleton.SBAS.SaveData(sbd)
        Dim macroLine = IO.File.ReadAllLines(sbd).Select(Function(l) l.Split(ControlChars.Tab)).Single(Function(r) r(0) = "C" AndAlso r(1) = macroId)
        Assert.Equal(fluxId, macroLine(6))
    End Sub

    <Fact>
    Public Sub RemoveCellsWithoutAnEditSessionIsToldAndKeepsTheCell()
        Dim cells = Budget.Cells(folder, "CELLS", A, B)
        Pick(cells, "FID = 0")
        ' Without StartEditing the job only says so, and both rows and cells stay.
        Click(Of RemoveCells)(Dialogs.Press("Yes"))

        Assert.Contains("An Edit session must be started, before a cell can be removed.", Dialogs.Seen)
        Assert.Equal(2, Rows("CELLS").Length)
        Assert.All(Rows("CELLS"), Sub(r) Assert.NotNull(Alt.GetCell(CStr(r.Attributes("ID")))))
    End Sub

    <Fact>
    Public Sub RemoveCellsKeepsTheRowTheUserDeclinesAndItsCell()
        Dim cells = Budget.Cells(folder, "CELLS", A, B, C)
        Dim ids = Rows("CELLS").Select(Function(r) CStr(r.Attributes("ID"))).ToArray()
        ' All three cells are selected. The answers confirm the first, decline the second and
        ' confirm the third, so only B survives.
        Pick(cells, "")
        Host.StartEditing()
        Click(Of RemoveCells)(Dialogs.Press("Yes"), Dialogs.Press("No"), Dialogs.Press("Yes"))

        Assert.Equal({ids(1)}, Rows("CELLS").Select(Function(r) CStr(r.Attributes("ID"))))
        Assert.Equal({False, True, False}, ids.Select(Function(id) Alt.GetCell(id) IsNot Nothing))
    End Sub

    <Fact>
    Public Sub RemoveMacroBudgetDropsTheLayerAndBothParentCellsAndFreesTheMicroCells()
        ' Four cells span x 0 to 40. One macro polygon covers A and B and the other covers C and
        ' D, so both macro shapes become parent cells.
        Dim cells = Budget.Cells(folder, "CELLS", A, B, C, "POLYGON((30 0,40 0,40 10,30 10,30 0))")
        Host.AddGraphic("POLYGON((1 1,19 1,19 9,1 9,1 1))")
        Host.AddGraphic("POLYGON((21 1,39 1,39 9,21 9,21 1))")
        Host.SelectAllGraphics()
        Click(Of ConvertGraphicsToLayer)(Budget.NewBudget(IO.Path.Combine(folder, "MACRO.shp"), cells.Name))
        Dim parents = Rows("MACRO").Select(Function(r) CStr(r.Attributes("ID"))).ToArray()
        Assert.All(parents, Sub(id) Assert.True(Alt.GetCell(id).IsParentCell))

        Click(Of RemoveMacroBudget)()
        ' The removal form is modeless, so it is found among the open forms. The confirmation it
        ' raises is modal, hence the Yes queued before btnRemove is clicked.
        Dim f = Dialogs.OpenForm(Of frmRemoveMacro)()
        Assert.Equal({"MACRO (Macro Budget Cell)"}, f.cmbMacroCell.Items.Cast(Of String)())
        f.cmbMacroCell.SelectedIndex = 0
        Dialogs.Answer(Dialogs.Press("Yes"))
        Dialogs.Click(f, "btnRemove")

        Assert.Equal(1, Host.Map.LayerCount)
        Assert.Same(cells, Host.Map.Layer(0))
        Assert.All(parents, Sub(id) Assert.Null(Alt.GetCell(id)))
        ' Removing the parents frees the micro cells: none is left collapsed.
        Assert.All(Rows("CELLS"), Sub(r) Assert.False(Alt.GetCell(CStr(r.Attributes("ID"))).IsCollapsedCell))
    End Sub

    <Fact>
    Public Sub RemoveMacroBudgetListsEveryMacroLayerAndRemovesEachOneTopLevelOrInAGroup()
        Dim cells = Budget.Cells(folder, "CELLS", A, B, C, "POLYGON((30 0,40 0,40 10,30 10,30 0))")
        ' MACROA is made before MACROB, so MACROB lies above it until MACROA moves into the group.
        Dim grouped = Macro("MACROA", cells, "POLYGON((1 1,19 1,19 9,1 9,1 1))")
        ' its first row covers no cell, so only its second is a parent cell
        Dim top = Macro("MACROB", cells, "POLYGON((50 0,60 0,60 10,50 10,50 0))", "POLYGON((21 1,39 1,39 9,21 9,21 1))")
        Dim parents = Rows("MACROA").Concat(Rows("MACROB")).Select(Function(r) CStr(r.Attributes("ID"))).ToArray()
        Assert.False(Alt.GetCell(CStr(Rows("MACROB")(0).Attributes("ID"))).IsParentCell)
        Dim group As New GroupLayer With {.Name = "GROUP"}
        Host.Map.DeleteLayer(grouped)
        group.Add(grouped)
        Host.Map.AddLayer(group)
        ' a layer with no features, on top
        Using w = Shapefile.OpenWrite(IO.Path.Combine(folder, "EMPTY.shp"), New NetTopologySuite.IO.Esri.Shapefiles.Writers.ShapefileWriterOptions(ShapeType.Polygon, New NetTopologySuite.IO.Esri.Dbf.Fields.DbfCharacterField("NAME")))
        End Using
        Host.AddData({IO.Path.Combine(folder, "EMPTY.shp")})
        ' a user's own polygons, and a shape with the alternative's id whose cell the alternative lacks
        OwnLayer("PLAIN", A, New NetTopologySuite.Features.AttributesTable From {{"NAME", "PLAIN"}})
        ' OWN carries the alternative's id but an ID with no cell. Like PLAIN and EMPTY, it must
        ' not be offered for removal.
        OwnLayer("OWN", B, New NetTopologySuite.Features.AttributesTable From {{"ALT_ID", Alt.Id}, {"ID", "NONE"}, {"NAME", "OWNCELL"}})

        Click(Of RemoveMacroBudget)()
        Dim f = Dialogs.OpenForm(Of frmRemoveMacro)()
        ' Only the two macro layers are listed, in map order, the grouped one first because the
        ' group was added above MACROB.
        Assert.Equal({grouped.Name, top.Name}, f.cmbMacroCell.Items.Cast(Of String)())
        ' Index 1 is removed before 0, so the remaining macro layer sits at index 0 whether or not
        ' the list is rebuilt after the first removal.
        For Each i In {1, 0}
            f.cmbMacroCell.SelectedIndex = i
            Dialogs.Answer(Dialogs.Press("Yes"))
            Dialogs.Click(f, "btnRemove")
        Next

        ' Both macro layers are gone and every other layer stays, including the group, which is
        ' now empty.
        Assert.Equal({"OWN", "PLAIN", "EMPTY", "GROUP", cells.Name}, Enumerable.Range(0, Host.Map.LayerCount).Select(Function(i) Host.Map.Layer(i).Name))
        Assert.Equal(0, group.Count)
        Assert.All(parents, Sub(id) Assert.Null(Alt.GetCell(id)))
        Assert.All(Rows("CELLS"), Sub(r) Assert.False(Alt.GetCell(CStr(r.Attributes("ID"))).IsCollapsedCell))
    End Sub
End Class
