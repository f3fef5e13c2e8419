Module ErrorHandling

    ''' <summary>
    ''' Tells the user which routine failed, with the error's number and description.
    ''' </summary>
    Public Sub WriteErrorMsg(ByVal ErrNumber As Object, ByVal ErrDescription As String, ByVal RoutineName As String)
        MsgBox(ErrNumber & "  " & ErrDescription & ", " & RoutineName, MsgBoxStyle.Exclamation)
    End Sub

End Module
