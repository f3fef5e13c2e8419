Imports ESRI.ArcGIS.Framework
Imports SBAS_Arc10_Tools
Imports Xunit

Public Class StartTests
    Inherits AddInTest

    <Fact>
    Public Sub HostStartMakesEveryDeclaredCommandAndHandsTheApplicationToTheAddIn()
        ' The manifest is read from the folder the add-in assembly was loaded from.
        Dim manifest = XDocument.Load(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(frmSingletonSBAS).Assembly.Location), "Config.esriaddinx"))
        ' Matching on LocalName ignores the manifest's XML namespace. Each child of a Commands
        ' element gives its class name.
        Dim declared = manifest.Descendants().Where(Function(e) e.Name.LocalName = "Commands").Elements().Select(Function(e) e.Attribute("class").Value)
        ' Both lists are sorted, so creation order does not matter but every name and its count
        ' must match.
        Assert.Equal(declared.OrderBy(Function(s) s), Host.Commands.Select(Function(c) c.Button.GetType().Name).OrderBy(Function(s) s))
        Assert.Same(Host.Application, SBAS_Arc10_Tools.My.ArcMap.Application)
    End Sub

    <Fact>
    Public Sub AButtonGetsTheSingletonWithItsEngineAndTheApplicationFoundThroughAppROT()
        Dim button = Command(Of AltNew)()
        ' A newly made AppROT must still lead back to the host's application.
        Dim rot As New AppROT
        Assert.Same(Host.Application, Singleton.GetMxApplicationFromAppROT(rot))
        Assert.Same(Host.Application, Singleton.App)
        Assert.Same(Host.Document, Singleton.Doc)
        Assert.Same(Host.Map, Singleton.Map)
        Dim ok As Boolean
        Dim id = Singleton.SBAS.CreateAlternative("START", ok)
        Assert.True(ok)
        Assert.Equal("START", Singleton.SBAS.GetAlternative(id).Label)
    End Sub
End Class
