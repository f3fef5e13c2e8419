Imports ArcMap
Imports ESRI.ArcGIS.Desktop.AddIns
Imports SBAS_Arc10_Tools

''' <summary>
''' The host's start-up, done once per process: the add-in keeps the first application, singleton
''' and engine it finds. Fresh gives each job an empty map and engine, as at a new start.
''' </summary>
Public Module Startup
    Private _host As ArcMapHost

    Public ReadOnly Property Host As ArcMapHost
        Get
            If _host Is Nothing Then _host = New ArcMapHost()
            Return _host
        End Get
    End Property

    ''' <summary>The button the host made for the given class from Config.esriaddinx.</summary>
    Public Function Command(Of T As Button)() As T
        Return Host.Commands.Select(Function(c) c.Button).OfType(Of T)().Single()
    End Function

    ''' <summary>Clicks the add-in's button, answering the dialogs it opens with the given steps.</summary>
    Public Sub Click(Of T As Button)(ParamArray answers() As Action(Of Form))
        Dialogs.Answer(answers)
        Command(Of T)().Click()
    End Sub

    Public ReadOnly Property Singleton As frmSingletonSBAS
        Get
            Dim unused = Host
            Return frmSingletonSBAS.GetSingleton
        End Get
    End Property

    ''' <summary>
    ''' Empties the map, the graphics, the engine and the session's list of alternatives. The host
    ''' starts first: the add-in's modules take the singleton when they are first touched.
    ''' </summary>
    Public Sub Fresh()
        Dim unused = Host
        ResetSession()
    End Sub

    Private Sub ResetSession()
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) Not TypeOf x Is frmSingletonSBAS).ToList()
            f.Close()
        Next
        Host.ClearSelection()
        Host.SelectLayer(Nothing)
        While Host.Map.LayerCount > 0
            Host.Map.DeleteLayer(Host.Map.Layer(0))
        End While
        Host.Map.DeleteAllElements()
        Singleton.SBAS.Clear()
        modAlternatives.strAltArray = Nothing
        Singleton.SaveAltPathFileName = ""
        Dialogs.Reset()
    End Sub

    ''' <summary>A new empty folder whose whole path is upper case, as the add-in's .sbd paths need.</summary>
    Public Function DataFolder() As String
        Dim folder = IO.Path.Combine("/SBASTEST", Guid.NewGuid().ToString("N").ToUpperInvariant())
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function
End Module

''' <summary>A job's test: xunit makes one per test, so each starts on a fresh map and engine.</summary>
Public MustInherit Class AddInTest
    Protected Sub New()
        Fresh()
    End Sub
End Class
