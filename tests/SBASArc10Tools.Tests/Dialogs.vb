Imports System.Windows.Forms

''' <summary>
''' Answers the add-in's message boxes, input boxes and modal forms from a test, the way a user
''' would: each answer is taken in turn by the next modal form that opens. A message box with no
''' answer waiting is closed with its default button. Every message and prompt shown is kept in Seen.
''' </summary>
Public Class Dialogs
    Public Shared ReadOnly Seen As New List(Of String)
    Private Shared ReadOnly answers As New Queue(Of Action(Of Form))
    Private Shared ReadOnly handled As New HashSet(Of Form)
    Private Shared WithEvents timer As Timer

    ''' <summary>Queues answers for the next modal forms, in order.</summary>
    Public Shared Sub Answer(ParamArray steps() As Action(Of Form))
        If timer Is Nothing Then
            timer = New Timer With {.Interval = 50}
            timer.Start()
        End If
        For Each s In steps : answers.Enqueue(s) : Next
    End Sub

    Public Shared Sub Reset()
        Seen.Clear() : answers.Clear()
    End Sub

    ''' <summary>Presses the button whose text (without the accelerator's &amp;) is given.</summary>
    Public Shared Function Press(text As String) As Action(Of Form)
        Return Sub(f) Click(f, text)
    End Function

    ''' <summary>Types into an input box and presses OK (or Cancel when text is Nothing).</summary>
    Public Shared Function Type(text As String) As Action(Of Form)
        Return Sub(f)
                   If text Is Nothing Then Click(f, "Cancel") : Return
                   Find(Of TextBox)(f).Text = text
                   Click(f, "OK")
               End Sub
    End Function

    Public Shared Sub Click(f As Control, text As String)
        For Each b In All(Of ButtonBase)(f)
            If b.Text.Replace("&", "") = text OrElse b.Name = text Then
                If TypeOf b Is Button Then DirectCast(b, Button).PerformClick() Else b.Select() : DirectCast(b, RadioButton).Checked = True
                Return
            End If
        Next
        Throw New InvalidOperationException("No button " & text & " on " & f.Text)
    End Sub

    Public Shared Function Find(Of T As Control)(f As Control, Optional name As String = Nothing) As T
        For Each c In All(Of T)(f)
            If name Is Nothing OrElse c.Name = name Then Return c
        Next
        Return Nothing
    End Function

    Public Shared Iterator Function All(Of T As Control)(root As Control) As IEnumerable(Of T)
        For Each c As Control In root.Controls
            If TypeOf c Is T Then Yield DirectCast(c, T)
            For Each d In All(Of T)(c) : Yield d : Next
        Next
    End Function

    ''' <summary>The open form of the given type, if any (for modeless forms).</summary>
    Public Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Private Shared Sub Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Modal OrElse handled.Contains(f) OrElse Not f.Visible Then Continue For
            handled.Add(f)
            Dim msg = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Seen.Add(If(msg IsNot Nothing, CStr(msg.GetValue(f)), String.Join(" ", All(Of Label)(f).Select(Function(l) l.Text))))
            If answers.Count > 0 Then
                answers.Dequeue()(f)
            ElseIf msg IsNot Nothing Then
                If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else All(Of Button)(f).First().PerformClick()
            End If
        Next
    End Sub
End Class
