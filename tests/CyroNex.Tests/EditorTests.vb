''' <summary>The test-plan editing commands, started as the ribbon starts them.</summary>
<Collection("AddIn")>
Public Class EditorTests
    <Fact>
    Public Sub InsertSectionAddsARowAndRenumbersTheLaterSections()
        Using Host As New AddInHost(), Answers As New Dialogs()
            Host.Plan("Section|Title", "1|First", "'1.1|Sub", "2|Second")
            Host.SelectRange("B4")
            Host.Click("InsertSectionButton")
            Assert.Equal("1,1.1,2,3", Host.Column(2))
            Assert.Equal("First,Sub,New Section 2,Second", String.Join(",", {4, 5, 6, 7}.Select(Function(r) Host.Cell(r, 3))))
            Assert.Empty(Answers.Seen)
        End Using
    End Sub
End Class
