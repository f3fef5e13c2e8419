' Registers the hooks the host passes to each add-in entry point in one shared list, so module
' code can find a host object by its type. The first instance to be initialized becomes the shared
' singleton and owns the list. Later instances only add their hook to that list.
Imports System.ComponentModel
Imports ESRI.ArcGIS.Desktop.AddIns

Namespace My.Internal
<DebuggerNonUserCode()> _
<StartupObjectAttribute()> _
Public Class AddInStartupObject
    Inherits AddInEntryPoint

    Private m_addinHooks As List(Of Object)
    Private Shared _sAddInHostManager As AddInStartupObject

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Protected Overrides Function Initialize(ByVal hook As Object) As Boolean
        ' Only the first instance's Initialize returns True; later instances return False.
        Dim createSingleton As Boolean = _sAddInHostManager Is Nothing
        If createSingleton Then
            _sAddInHostManager = Me
            m_addinHooks = New List(Of Object)
            m_addinHooks.Add(hook)
        ElseIf Not _sAddInHostManager.m_addinHooks.Contains(hook) Then
            _sAddInHostManager.m_addinHooks.Add(hook)
        End If
        Return createSingleton
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Protected Overrides Sub Shutdown()
        ' After this, GetHook returns Nothing and GetThis returns Nothing until Initialize runs
        ' again.
        _sAddInHostManager = Nothing
        m_addinHooks = Nothing
    End Sub

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Friend Shared Function GetHook(Of T As Class)() As T
        If _sAddInHostManager IsNot Nothing Then
            ' Returns the first hook of type T in the order the hooks were added.
            For Each o As Object In _sAddInHostManager.m_addinHooks
                If TypeOf o Is T Then
                    Return DirectCast(o, T)
                End If
            Next
        End If
        Return Nothing
    End Function

    Public Shared Function GetThis() As AddInStartupObject
        Return _sAddInHostManager
    End Function

End Class
End Namespace
