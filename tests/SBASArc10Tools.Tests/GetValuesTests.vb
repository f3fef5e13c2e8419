Imports ESRI.ArcGIS.Carto
Imports NetTopologySuite.Features
Imports NetTopologySuite.IO.Esri
Imports SBAS_Arc10_Tools
Imports Xunit

''' <summary>
''' Each test gets a new instance. AddInTest's constructor runs Fresh first, so the map and engine
''' are empty before the folder field below is set.
''' </summary>
Public Class GetValuesTests
    Inherits AddInTest

    ''' <summary>
    ''' A, B and C are 10 by 10 squares side by side from x 0 to 30, each sharing an edge with the
    ''' next. AtoB runs from A's centre (5,5) to B's centre (15,5).
    ''' </summary>
    Const A = "POLYGON((0 0,10 0,10 10,0 10,0 0))", B = "POLYGON((10 0,20 0,20 10,10 10,10 0))", C = "POLYGON((20 0,30 0,30 10,20 10,20 0))"
    Const AtoB = "LINESTRING(5 5,15 5)"

    ''' <summary>
    ''' A new upper-case folder per test, so one test's shapefiles never meet another's.
    ''' </summary>
    Private folder As String = DataFolder()

    ''' <summary>
    ''' Reads the shapefile from disk rather than through the map, so asserts see what the add-in
    ''' actually wrote.
    ''' </summary>
    Private Function Rows(name As String) As Feature()
        Return Shapefile.ReadAllFeatures(IO.Path.Combine(folder, name & ".shp"))
    End Function

    Private Shared Function Layer(name As String) As ILayer
        ' Matches by prefix because map layer names can carry more text after the file name.
        ' Single throws unless exactly one layer starts with the name.
        Return Enumerable.Range(0, Host.Map.LayerCount).Select(Function(i) Host.Map.Layer(i)).Single(Function(x) x.Name.StartsWith(name))
    End Function

    Private Shared Sub Pick(layer As ILayer, where As String)
        Host.SelectLayer(layer)
        Host.SelectFeatures(where)
    End Sub

    ''' <summary>The engine's own flux dialog answered with Q, as the user sets it there.</summary>
    Private Shared Sub SetQ(altName As String, fluxId As String, q As String)
        ' status is only handed to EditFluxProps and never read here.
        Dim status As Short
        Singleton.SBAS.SetCurrentAlternative(modAlternatives.GetIDofAlt(altName))
        ' The answer is queued before EditFluxProps opens the dialog, so it is ready when the form
        ' appears.
        Dialogs.Answer(Sub(f)
                           Dialogs.Find(Of TextBox)(f, "txtQ").Text = q
                           Dialogs.Click(f, "OK")
                       End Sub)
        Singleton.SBAS.EditFluxProps(fluxId, status)
    End Sub

    <Fact>
    Public Sub EditValuesOnAMacroCellCopiesTheEngineQIntoItsFluxWhateverLayersLieAboveIt()
        Dim cells = Budget.Cells(folder, "CELLS", A, B)
        Budget.Fluxes(folder, "FLUXES", AtoB)
        ' The rectangle (1,1)-(19,9) lies within A and B and holds both flux endpoints, (5,5) and
        ' (15,5).
        Host.AddGraphic("POLYGON((1 1,19 1,19 9,1 9,1 1))")
        Host.SelectAllGraphics()
        Click(Of ConvertGraphicsToLayer)(Budget.NewBudget(IO.Path.Combine(folder, "MACRO.shp"), cells.Name))
        Dim macro = Layer("MACRO")
        Dim fluxId = CStr(Rows("FLUXES").Single().Attributes("ID"))
        ' Every edit dialog is cancelled, so the Q later read from QVALUE can only come from the
        ' engine value set just before.
        Dim cancel As Action(Of Form) = Sub(f) Dialogs.Click(f, "Cancel")

        ' the macro layer lies above the flux layer
        SetQ("ALT", fluxId, "100")
        Pick(macro, "FID = 0")
        Click(Of EdiValues)(cancel)
        Assert.Equal(100.0, CDbl(Rows("FLUXES").Single().Attributes("QVALUE")))

        ' a flux layer of another alternative lies above them all
        Click(Of AltNew)(Dialogs.Type("ALTB"))
        ' OTHER runs from (5,2) to (15,2), so its ends also fall inside the macro rectangle.
        Budget.Fluxes(folder, "OTHER", "LINESTRING(5 2,15 2)")
        ' SetQ makes ALT current again, so 200 goes to the original flux even though ALTB was just
        ' created.
        SetQ("ALT", fluxId, "200")
        Pick(macro, "FID = 0")
        Click(Of EdiValues)(cancel)
        Assert.Equal(200.0, CDbl(Rows("FLUXES").Single().Attributes("QVALUE")))
    End Sub

    <Fact>
    Public Sub EditValuesOnAFluxFindsTheMacroCellAtItsEndBelowACellDrawnAfterTheLastSave()
        ' The flux from (5,5) to (25,5) starts inside the macro rectangle and ends in C, outside
        ' it.
        Dim cells = Budget.Cells(folder, "CELLS", A, B, C)
        Host.AddGraphic("POLYGON((1 1,19 1,19 9,1 9,1 1))")
        Host.SelectAllGraphics()
        Click(Of ConvertGraphicsToLayer)(Budget.NewBudget(IO.Path.Combine(folder, "MACRO.shp"), cells.Name))
        Budget.Fluxes(folder, "FLUXES", "LINESTRING(5 5,25 5)")
        AlternativesTests.Save("ALT", folder & "/ALT.sbd")
        ' LATER repeats square C over the flux's far end and is drawn after the save, so ALT.sbd
        ' does not know it.
        Budget.Cells(folder, "LATER", C)
        Fresh()
        Host.Application.AddDataPrompt = Function() {folder & "/MACRO.shp", folder & "/FLUXES.shp", folder & "/LATER.shp"}
        Click(Of LoadSBASLayer)()
        ' Layer 0 is the top of the map, so the macro lies below LATER.
        Assert.Equal("LATER", Host.Map.Layer(0).Name.Split(" "c)(0))

        ' No to the macro question, Cancel to the flux dialog
        Dim noOrCancel As Action(Of Form) = Sub(f) Dialogs.Click(f, If(Dialogs.All(Of Button)(f).Any(Function(b) b.Text = "Cancel"), "Cancel", "No"))
        Pick(Layer("FLUXES"), "")
        Click(Of EdiValues)(noOrCancel, noOrCancel)
        Assert.Contains(Dialogs.Seen, Function(m) m.StartsWith("An endpoint of the selected Flux interects a Macro Budget Cell."))
    End Sub

    <Fact>
    Public Sub SaveWritesTheNewPathIntoTheLayersInTheMapAndNotIntoALayerTakenOutOfIt()
        Dim cells = Budget.Cells(folder, "CELLS", A)
        Budget.Fluxes(folder, "FLUXES", AtoB)
        AlternativesTests.Save("ALT", folder & "/ALT.sbd")
        ' CELLS leaves the map after the first save, while its file keeps the ALT.sbd path.
        Host.Map.DeleteLayer(cells)
        Dim coast = IO.Path.Combine(folder, "COAST.shp")
        ' COAST carries only a NAME attribute.
        Shapefile.WriteAllFeatures({New Feature(New NetTopologySuite.IO.WKTReader().Read("LINESTRING(0 20,30 20)"), New AttributesTable From {{"NAME", "coast"}})}, coast)
        Host.AddData({coast})

        AlternativesTests.Save("ALT", folder & "/MOVED.sbd")
        Assert.Equal(folder & "/MOVED.sbd", CStr(Rows("FLUXES").Single().Attributes("SBAS_FILE")))
        Assert.Equal(folder & "/ALT.sbd", CStr(Rows("CELLS").Single().Attributes("SBAS_FILE")))
    End Sub
End Class
