' Gets the ArcMap application from the add-in's startup object and keeps it in a module field. The
' other properties cast that application, or its document, to the interface they expose. Each
' property returns Nothing when no matching hook is registered or the cast fails.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Namespace My
Friend Module ArcMap

    Private s_app As IApplication
    Private s_docEvent As IDocumentEvents_Event

    Public ReadOnly Property Application() As IApplication
        Get
            ' Only a non-Nothing result sticks in the cache, so a call made before any hook is
            ' registered tries again next time.
            If (s_app Is Nothing) Then
                s_app = _
                    TryCast(Internal.AddInStartupObject.GetHook(Of IMxApplication)(), IApplication)
            End If
            Return s_app
        End Get
    End Property

    Public ReadOnly Property Document() As IMxDocument
        Get
            If (Application IsNot Nothing) Then
                Return TryCast(Application.Document, IMxDocument)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ThisApplication() As IMxApplication
        Get
            Return TryCast(Application, IMxApplication)
        End Get
    End Property

    Public ReadOnly Property DockableWindowManager() As IDockableWindowManager
        Get
            Return TryCast(Application, IDockableWindowManager)
        End Get
    End Property

    Public ReadOnly Property Events() As IDocumentEvents_Event
        Get
            ' The cast runs again on every call and overwrites the field, so the field always
            ' holds the events object of the current document.
            s_docEvent = TryCast(Document, IDocumentEvents_Event)
            Return s_docEvent
        End Get
    End Property

End Module
End Namespace
