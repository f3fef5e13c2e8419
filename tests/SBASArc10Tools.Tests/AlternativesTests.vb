Imports ESRI.ArcGIS.Carto
Imports NetTopologySuite.IO.Esri
Imports SBAS_Arc10_Tools
Imports Xunit

''' <summary>
''' Each test drives the add-in as a user does: it clicks a command and answers its prompts or form.
''' It then checks the engine's alternatives, the session list modAlternatives.strAltArray, the
''' shapefiles read back from disk and the messages gathered in Dialogs.Seen.
''' </summary>
Public Class AlternativesTests
    Inherits AddInTest

    ''' <summary>
    ''' A and B are 10 by 10 squares that share the edge x = 10, and L runs from (5,5) to (15,5), so
    ''' it crosses from A into B.
    ''' </summary>
    Const A = "POLYGON((0 0,10 0,10 10,0 10,0 0))", B = "POLYGON((10 0,20 0,20 10,10 10,10 0))", L = "LINESTRING(5 5,15 5)"

    ''' <summary>
    ''' Reads the shapefile from disk, so assertions see the attributes the add-in actually wrote
    ''' rather than what a map layer holds in memory.
    ''' </summary>
    Private Shared Function Rows(folder As String, name As String) As NetTopologySuite.Features.Feature()
        Return Shapefile.ReadAllFeatures(IO.Path.Combine(folder, name & ".shp"))
    End Function

    ''' <summary>
    ''' Gives the session list's names in list order, which the tests compare with the order in
    ''' which the alternatives were created.
    ''' </summary>
    Private Shared Function Names() As String()
        Return modAlternatives.strAltArray.Select(Function(r) r.AltName).ToArray()
    End Function

    ''' <summary>AltSave's form: the alternative chosen, the path typed, Save pressed.</summary>
    Friend Shared Sub Save(alt As String, path As String)
        ' The fields are filled only after AltSave has opened the form, and pressing Save runs the
        ' form's own save handler.
        Click(Of AltSave)()
        Dim form = Dialogs.OpenForm(Of frmAltSave)()
        form.cmbAlt.Text = alt
        form.tbFile.Text = path
        form.btnSave.PerformClick()
    End Sub

    ''' <summary>Cell and flux layers of a new alternative ALT, saved to ALT.sbd in a new folder; returns the folder.</summary>
    Private Shared Function SavedLayers() As String
        ' The engine has no alternative yet, so Budget.Cells answers the name prompt with "ALT"
        ' and both layers belong to ALT. FLUXES, made second, goes to the same last alternative.
        Dim folder = DataFolder()
        Budget.Cells(folder, "CELLS", A, B)
        Budget.Fluxes(folder, "FLUXES", L)
        Save("ALT", folder & "/ALT.sbd")
        Return folder
    End Function

    <Fact>
    Public Sub NewAlternativeTwiceGivesTwoAlternativesInTheEngineAndTheSessionList()
        Click(Of AltNew)(Dialogs.Type("ALTA"))
        ' ALTA is made current between the two creations, and the checks below still expect both
        ' alternatives, in creation order.
        modAlternatives.CurrentAlternative("ALTA")
        Click(Of AltNew)(Dialogs.Type("ALTB"))
        Assert.Equal(2, Singleton.SBAS.GetNumberAlternatives())
        Assert.Equal({"ALTA", "ALTB"}, Names())
        ' The success message is counted rather than just found, so each of the two creations must
        ' report it.
        Assert.Equal(2, Dialogs.Seen.Where(Function(m) m = "Alternative successfully created.").Count())
        Click(Of AltSave)()
        ' The save form's list of alternatives must match the session list in content and order.
        Assert.Equal({"ALTA", "ALTB"}, Dialogs.OpenForm(Of frmAltSave)().cmbAlt.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub NewAlternativeWithAnEmptyNameIsCancelledAndWithAUsedNameIsAskedAgain()
        Click(Of AltNew)(Dialogs.Type("ALTA"))
        ' An empty name is reported as a cancellation, and the failure message is the last thing
        ' said.
        Click(Of AltNew)(Dialogs.Type(""))
        Assert.Contains("Creation of an Alternative cancelled by user.", Dialogs.Seen)
        Assert.Equal("Alternative creation failed.", Dialogs.Seen.Last())
        ' Two answers are queued: "ALTA" is refused as already used, and the prompt is shown again
        ' and takes "ALTB".
        Click(Of AltNew)(Dialogs.Type("ALTA"), Dialogs.Type("ALTB"))
        Assert.Contains(Dialogs.Seen, Function(m) m.StartsWith("Alternative Name already exists."))
        ' Neither the cancelled nor the refused attempt adds a name to the session list.
        Assert.Equal({"ALTA", "ALTB"}, Names())
    End Sub

    <Fact>
    Public Sub SaveWritesTheSbdThroughTheEngineAndItsPathIntoEveryFeatureOfThatAlternative()
        Dim folder = DataFolder()
        Budget.Cells(folder, "CELLS", A, B)
        Budget.Fluxes(folder, "FLUXES", L)
        ' ALTB becomes the last alternative, so the OTHER layer made next belongs to ALTB rather
        ' than ALT.
        Click(Of AltNew)(Dialogs.Type("ALTB"))
        Budget.Cells(folder, "OTHER", A)
        ' Saving ALT must write the path only into ALT's layers.
        Save("ALT", folder & "/ALT.sbd")

        Dim sbd = folder & "/ALT.sbd"
        ' The first line of the saved file must contain ALT's id followed by its name between
        ' ampersands, in the form &<id>ALT&.
        Assert.Contains("&" & modAlternatives.GetIDofAlt("ALT") & "ALT&", IO.File.ReadAllLines(sbd)(0))
        Assert.All(Rows(folder, "CELLS").Concat(Rows(folder, "FLUXES")), Sub(r) Assert.Equal(sbd, r.Attributes("SBAS_FILE")))
        ' OTHER belongs to ALTB, so its SBAS_FILE stays blank. Trim keeps any padding in the
        ' stored text from mattering.
        Assert.Equal("", CStr(Rows(folder, "OTHER").Single().Attributes("SBAS_FILE")).Trim())
    End Sub

    <Fact>
    Public Sub SaveBrowseCancelledKeepsThePathAndASaveThatFailsSaysSoAndLeavesTheLayers()
        Dim folder = DataFolder()
        Budget.Cells(folder, "CELLS", A)
        Click(Of AltSave)()
        Dim form = Dialogs.OpenForm(Of frmAltSave)()
        form.cmbAlt.Text = "ALT"
        ' The path points under a folder that does not exist in the new data folder, so the save
        ' later fails.
        form.tbFile.Text = folder & "/NOFOLDER/ALT.sbd"
        ' The browse dialog's answer is queued as Cancel before Browse is pressed, and the typed
        ' path must survive it.
        Dialogs.Answer(Dialogs.Press("Cancel"))
        form.cmdBrowse.PerformClick()
        Assert.Equal(folder & "/NOFOLDER/ALT.sbd", form.tbFile.Text)
        form.btnSave.PerformClick()
        Assert.Contains(Dialogs.Seen, Function(m) m.StartsWith("Alternative not saved."))
        ' After the failed save, the layer keeps a blank SBAS_FILE and the singleton records no
        ' save path.
        Assert.Equal("", CStr(Rows(folder, "CELLS").Single().Attributes("SBAS_FILE")).Trim())
        Assert.Equal("", Singleton.SaveAltPathFileName)
    End Sub

    <Fact>
    Public Sub SaveWithNoPathSaysSoAloneAndCancelSaysTheAlternativeWasNotSaved()
        Click(Of AltNew)(Dialogs.Type("ALTA"))
        Click(Of AltSave)()
        Dim form = Dialogs.OpenForm(Of frmAltSave)()
        ' Clears the creation's messages so the next check sees only what an empty path produces.
        Dialogs.Seen.Clear()
        form.tbFile.Text = ""
        form.btnSave.PerformClick()
        ' Exactly one message: an empty path is reported on its own, with no "not saved" message
        ' after it.
        Assert.Equal({"Select *.sbd file to save."}, Dialogs.Seen)
        Click(Of AltSave)()
        Dialogs.OpenForm(Of frmAltSave)().cmdCancel.PerformClick()
        ' Cancelling the save form warns that the alternative was not saved, as the last message.
        Assert.Equal("Alternative was not saved.  Be sure to save your alternative before exiting ArcMap.", Dialogs.Seen.Last())
    End Sub

    ''' <summary>ALT loaded from the .sbd its layers name, the cells classed on RESIDUAL, the fluxes drawn with Arrow at End.</summary>
    Private Shared Sub AssertLoaded(folder As String, id As String)
        ' The loaded alternative must be the one saved before, with the same id and label and as
        ' the only alternative in both the engine and the session list, so loading does not add a
        ' second one.
        Assert.Contains(Dialogs.Seen, Function(m) m.StartsWith("Alternative: ALT, from " & folder & "/ALT.sbd") AndAlso m.Contains("has successfully loaded for layer: "))
        Assert.Equal(1, Singleton.SBAS.GetNumberAlternatives())
        Assert.Equal("ALT", Singleton.SBAS.GetAlternative(id).Label)
        Assert.Equal({"ALT"}, Names())
        ' Every top-level layer is cast to IGeoFeatureLayer and DirectCast throws otherwise, so
        ' this helper fits only maps that hold nothing but feature layers.
        Dim layers = Enumerable.Range(0, Host.Map.LayerCount).Select(Function(i) DirectCast(Host.Map.Layer(i), IGeoFeatureLayer)).ToList()
        Dim classes = DirectCast(layers.Single(Function(x) x.Name = "CELLS").Renderer, ClassBreaksRenderer)
        Assert.Equal("RESIDUAL", classes.Field)
        Assert.Equal({"Cell Loss", "Cell Balance", "Cell Gain"}, classes.Label)
        ' The arrow comes from the document's style gallery, and Assert.Same requires the flux
        ' renderer to hold that very object rather than an equal copy.
        Dim arrow = Host.Document.StyleGallery.Items("line symbols", "ESRI.Style", "arrowend").Next().Item
        Assert.Same(arrow, DirectCast(layers.Single(Function(x) x.Name = "FLUXES").Renderer, SimpleRenderer).Symbol)
    End Sub

    <Fact>
    Public Sub LoadSBASLayerInAFreshStartLoadsTheAlternativeOfTheAddedLayersAndStylesThem()
        Dim folder = SavedLayers()
        ' The id is read before Fresh so it can be compared with the id the reloaded alternative
        ' gets.
        Dim id = modAlternatives.GetIDofAlt("ALT")
        Fresh()
        ' The add-data prompt is answered with both shapefiles, so LoadSBASLayer both adds the
        ' layers and loads the alternative they name.
        Host.Application.AddDataPrompt = Function() {folder & "/CELLS.shp", folder & "/FLUXES.shp"}
        Click(Of LoadSBASLayer)()
        AssertLoaded(folder, id)
    End Sub

    <Fact>
    Public Sub LoadAlternativeWithTheLayersAddedAtStartLoadsTheirAlternativeAndStylesThem()
        Dim folder = SavedLayers()
        Dim id = modAlternatives.GetIDofAlt("ALT")
        Fresh()
        ' Unlike the previous test, the layers are already in the map before AltLoad runs.
        Host.AddData({folder & "/CELLS.shp", folder & "/FLUXES.shp"})
        Click(Of AltLoad)()
        AssertLoaded(folder, id)
    End Sub

    <Fact>
    Public Sub LoadAlternativeWithNoLayerSaysSoAndWithAMovedSbdRegistersTheFileBrowsedTo()
        ' With no layers in the map, AltLoad gives this single message and nothing else.
        Click(Of AltLoad)()
        Assert.Equal({"Please add SBAS layers to the Table of Contents, then load the associated Alternative."}, Dialogs.Seen)

        Dim folder = SavedLayers()
        Dim id = modAlternatives.GetIDofAlt("ALT")
        Fresh()
        ' Moving the file leaves the layers naming a path that no longer exists, so AltLoad opens
        ' frmAltLoad showing the old path.
        IO.File.Move(folder & "/ALT.sbd", folder & "/MOVED.sbd")
        Host.AddData({folder & "/CELLS.shp", folder & "/FLUXES.shp"})
        Click(Of AltLoad)()
        Dim form = Dialogs.OpenForm(Of frmAltLoad)()
        Assert.Equal(folder & "/ALT.sbd", form.lblAlt.Text)
        ' The open dialog's file name is set and its answer queued as Open before Browse is
        ' pressed.
        form.CommonDialog1Open.FileName = folder & "/MOVED.sbd"
        Dialogs.Answer(Dialogs.Press("Open"))
        form.cmdBrowse.PerformClick()
        form.btnApply.PerformClick()
        ' Apply loads ALT from the moved file under its old id, and the message asks for a save so
        ' the layers record the new location.
        Assert.Contains("Alternative, ALT loaded.  Please save to apply location change.", Dialogs.Seen)
        Assert.Equal({"ALT"}, Names())
        Assert.Equal(id, modAlternatives.GetIDofAlt("ALT"))
        Assert.Equal("ALT", Singleton.SBAS.GetAlternative(id).Label)
    End Sub

    <Fact>
    Public Sub CopyAlternativeCopiesBothLayersIntoAGroupOfTheNewAlternativeLinkedToItsNewCellsAndFluxes()
        Dim folder = SavedLayers()
        Click(Of AltNew)(Dialogs.Type("ALTB"))
        ' OTHER belongs to ALTB, the last alternative, so it is a layer of a different
        ' alternative.
        Budget.Cells(folder, "OTHER", A)
        ' From the top the order is now OTHER, FLUXES, CELLS, so index 1 is FLUXES, and AddLayer
        ' puts it back on top.
        Dim fluxLayer = Host.Map.Layer(1)
        Host.Map.DeleteLayer(fluxLayer) : Host.Map.AddLayer(fluxLayer)   ' another alternative's layer between FLUXES and CELLS
        Click(Of AltCopy)()
        Dim form = Dialogs.OpenForm(Of frmAltCopy)()
        form.cmbAlts.SelectedItem = "ALT"
        ' Choosing ALT fills both boxes with ALT's layers, each with its type in brackets, even
        ' though OTHER sits between them.
        Assert.Equal({"CELLS (Littoral Cell)", "FLUXES (Flux)"}, {form.tbCellLayer.Text, form.tbFluxLayer.Text})
        ' Queues the answer "ALTCOPY" for the name prompt that Copy shows.
        Dialogs.Answer(Dialogs.Type("ALTCOPY"))
        form.btnCopy.PerformClick()

        Dim copy = Singleton.SBAS.GetAlternative(modAlternatives.GetIDofAlt("ALTCOPY"))
        Dim group = DirectCast(Host.Map.Layer(0), ICompositeLayer)
        Assert.Equal("ALTCOPY", Host.Map.Layer(0).Name)
        ' The copy arrives as a group layer on top, named after the new alternative and holding
        ' both layers with _copy names. The names are sorted, so their order inside the group is
        ' not checked.
        Assert.Equal({"CELLS_copy (Littoral Cell)", "FLUXES_copy (Flux)"}, Enumerable.Range(0, group.Count).Select(Function(i) group.Layer(i).Name).OrderBy(Function(n) n))
        Dim cells = Rows(folder, "CELLS_copy"), fluxes = Rows(folder, "FLUXES_copy")
        ' A and B give two cells and L gives one flux, so the copies hold three rows in all.
        Assert.Equal(3, cells.Length + fluxes.Length)
        Assert.All(cells.Concat(fluxes), Sub(r) Assert.Equal({copy.Id, "ALTCOPY"}, {r.Attributes("ALT_ID"), r.Attributes("ALT_NAME")}))
        ' Each copied ID resolves in the new alternative to a cell or flux whose label equals the
        ' row's NAME.
        Assert.All(cells, Sub(r) Assert.Equal(CStr(r.Attributes("NAME")).Trim(), copy.GetCell(CStr(r.Attributes("ID"))).Label))
        Assert.All(fluxes, Sub(r) Assert.Equal(CStr(r.Attributes("NAME")).Trim(), copy.GetFlux(CStr(r.Attributes("ID"))).Label))
    End Sub

    <Fact>
    Public Sub SaveFormShowsTheFileOfTheChosenAlternativesLayersWhateverTheirOrder()
        Dim folder = SavedLayers()
        Click(Of AltCopy)()
        Dim copy = Dialogs.OpenForm(Of frmAltCopy)()
        copy.cmbAlts.SelectedItem = "ALT"
        Dialogs.Answer(Dialogs.Type("ALTC"))
        copy.btnCopy.PerformClick()
        ' The first pass sees the ALTC group on top. The inner loop then moves CELLS and FLUXES to
        ' the top, so the second pass sees ALT's layers above the group.
        For Each order In {"ALTC group on top", "ALT's layers on top"}
            Click(Of AltSave)()
            Dim form = Dialogs.OpenForm(Of frmAltSave)()
            form.cmbAlt.SelectedItem = "ALT"
            ' Choosing ALT fills the path with the file its layers name.
            Assert.Equal(folder & "/ALT.sbd", form.tbFile.Text)
            form.tbFile.Text = "KEPT"
            form.cmbAlt.SelectedItem = "ALTC"
            ' Choosing ALTC must leave the typed path alone.
            Assert.Equal("KEPT", form.tbFile.Text)
            form.Close()
            For Each name In {"CELLS", "FLUXES"}
                Dim layer = Enumerable.Range(0, Host.Map.LayerCount).Select(Function(i) Host.Map.Layer(i)).Single(Function(x) x.Name.StartsWith(name))
                Host.Map.DeleteLayer(layer)
                Host.Map.AddLayer(layer)
            Next
        Next
    End Sub

    <Fact>
    Public Sub LoadAlternativeWithTheAltNameFieldSetToOneTheLayersLackTakesTheNameFromAlt_Name()
        SavedLayers()
        Try
            ' ALTNAME is not a field of the layers, which carry ALT_NAME, so loading must fall
            ' back to AltNameFldPC, "Alt_Name". WriteAttributeValues leaves that field name
            ' untouched.
            Singleton.WriteAttributeValues("ALTNAME", "ALT_ID", "ID", "NAME", "CONFIDENCE", "RESIDUAL", "SBAS_FILE", "QVALUE")
            Click(Of AltLoad)()
            ' The loading routine is also called directly. A failure would show a message ending
            ' with the routine's name, which WriteErrorMsg puts last.
            Command(Of AltNew)().FindSBASLayer_LoadAlt(Host.Map)
            Assert.DoesNotContain(Dialogs.Seen, Function(m) m.EndsWith("FindSBASLayer_LoadAlt"))
            Assert.Equal({"ALT"}, Names())
        Finally
            ' The field names live on the form that GetSingleton shares, so the defaults are put
            ' back even if an assertion fails.
            Singleton.InitDefaultFeatureClassAttributes()
        End Try
    End Sub

    <Fact>
    Public Sub ApplyingAnAlternativeToALayerBelowTheFirstAndRestoringItsValuesWorkWithoutAsking()
        Dim folder = SavedLayers()
        Click(Of AltNew)(Dialogs.Type("ALTB"))
        Dim altB = Singleton.SBAS.GetAlternative(modAlternatives.GetIDofAlt("ALTB"))
        Dialogs.Seen.Clear()
        ' CELLS sits at index 1 below FLUXES. Applying ALTB to it must succeed, and the rows then
        ' carry ALTB's id and name, with labels matching NAME.
        Assert.True(modAlternatives.ApplyAlttoLayers(altB, "CELLS (Littoral Cell)"))
        Assert.All(Rows(folder, "CELLS"), Sub(r) Assert.Equal({altB.Id, "ALTB", CStr(r.Attributes("NAME")).Trim()}, {r.Attributes("ALT_ID"), r.Attributes("ALT_NAME"), altB.GetCell(CStr(r.Attributes("ID"))).Label}))

        ' Every feature's RESIDUAL is overwritten with 9 through the feature class, so the restore
        ' has something to undo.
        Dim cells = DirectCast(Host.Map.Layer(1), IFeatureLayer).FeatureClass
        Dim cursor = cells.Search(Nothing, False), f = cursor.NextFeature()
        While f IsNot Nothing
            f.Value(cells.FindField("RESIDUAL")) = 9.0 : f.Store() : f = cursor.NextFeature()
        End While
        modAlternatives.RestoreAlternativeValues(altB, cells)
        ' Restoring writes ALTB's values back over the 9s, 0 for these cells, and no message is
        ' shown at any step since the clear.
        Assert.All(Rows(folder, "CELLS"), Sub(r) Assert.Equal(0.0, r.Attributes("RESIDUAL")))
        Assert.Empty(Dialogs.Seen)
    End Sub

    <Fact>
    Public Sub RecreateForALayerWithNoAlternativeNameListsTheExistingOnesAndPopulatesTheOneChosen()
        Dim folder = DataFolder()
        Dim layer = Budget.Cells(folder, "CELLS", A)
        Dim id = modAlternatives.GetIDofAlt("ALT")
        ' The layer belongs to ALT, but an empty alternative name is passed, so frmAltRecreate
        ' opens and lists the alternatives that exist.
        modAlternatives.RecreateAlternative("", layer)
        Dim form = Dialogs.OpenForm(Of frmAltRecreate)()
        Assert.Equal({"ALT"}, form.cmbAlts.Items.Cast(Of String)())
        form.optAltExisting.Checked = True
        form.cmbAlts.SelectedItem = "ALT"
        form.cmdRecreate.PerformClick()
        ' Choosing an existing alternative reuses it: there is still one alternative, and the row
        ' carries its id and name and matches its cell label.
        Assert.Equal(1, Singleton.SBAS.GetNumberAlternatives())
        Assert.Equal({"ALT"}, Names())
        Dim row = Rows(folder, "CELLS").Single()
        Assert.Equal({id, "ALT"}, {row.Attributes("ALT_ID"), row.Attributes("ALT_NAME")})
        Assert.Equal(CStr(row.Attributes("NAME")).Trim(), Singleton.SBAS.GetAlternative(id).GetCell(CStr(row.Attributes("ID"))).Label)
        ' Resets the singleton's RecreateAlt flag so it does not carry into later tests.
        Singleton.RecreateAlt = False
    End Sub

    <Fact>
    Public Sub CopyAlternativeWithNoSBASLayerInTheMapSaysNoAlternativeCanBeApplied()
        Click(Of AltNew)(Dialogs.Type("ALTA"))
        Click(Of AltCopy)()
        Dialogs.OpenForm(Of frmAltCopy)().cmbAlts.SelectedItem = "ALTA"
        ' ALTA exists but the map has no layer, so choosing it in the copy form gives this as the
        ' last message.
        Assert.Equal("Sorry, no Alternative can be applied.  Please first load SBAS layers into the Table of Contents.", Dialogs.Seen.Last())
    End Sub
End Class
