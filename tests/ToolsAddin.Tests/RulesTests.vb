Imports System.IO

Public Class RulesTests
    <Fact>
    Public Sub ReleaseNotesHelpTakesHighestNumberAndNeedsTheFolder()
        Dim Docs As String = Path.Combine(Path.GetTempPath(), "docs" & Guid.NewGuid.ToString("N"))
        Assert.Equal("", GetReleaseNotesHelp(Docs))
        Directory.CreateDirectory(Docs)
        Assert.Equal("", GetReleaseNotesHelp(Docs))
        File.WriteAllText(Path.Combine(Docs, "ReleaseInfo106.3.chm"), "")
        File.WriteAllText(Path.Combine(Docs, "ReleaseInfo106.12.chm"), "")
        File.WriteAllText(Path.Combine(Docs, "ReleaseInfo106.21.chm"), "")
        Assert.Equal(Path.Combine(Docs, "ReleaseInfo106.12.chm"), GetReleaseNotesHelp(Docs))
    End Sub
End Class
