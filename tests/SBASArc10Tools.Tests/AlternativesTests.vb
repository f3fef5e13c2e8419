Imports SBAS_Arc10_Tools
Imports Xunit

Public Class AlternativesTests
    Inherits AddInTest

    <Fact>
    Public Sub NewAlternativeTwiceGivesTwoAlternativesInTheEngineAndTheSessionList()
        Click(Of AltNew)(Dialogs.Type("ALTA"))
        Click(Of AltNew)(Dialogs.Type("ALTB"))
        Assert.Equal(2, Singleton.SBAS.GetNumberAlternatives())
        Assert.Equal({"ALTA", "ALTB"}, modAlternatives.strAltArray.Select(Function(r) r.AltName))
        Assert.Equal(2, Dialogs.Seen.Where(Function(m) m = "Alternative successfully created.").Count())
    End Sub
End Class
