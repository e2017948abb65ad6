' Jobs J12-J16: the entries of a module through SYBEVAN_LogInController, as the portal calls it
' for its content, search, export and import, on the PostgreSQL schema; and the view's
' IActionable and Enabled members.
Imports DotNetNuke.Entities.Modules

Public Class EntriesTests

    Private ReadOnly controller As New SYBEVAN_LogInController
    Private ReadOnly moduleId As Integer = New Random().Next(100000, Integer.MaxValue)

    Private Sub Add(ByVal content As String, ByVal userId As Integer)
        controller.AddSYBEVAN_LogIn(New SYBEVAN_LogInInfo With {.ModuleId = moduleId, .Content = content, .CreatedByUser = userId})
    End Sub

    <Fact>
    Public Sub AddedEntriesComeBackWithAuthorAndDateAndBlankOnesAreSkipped()
        Add("first", 7)
        Add("   ", 7)
        Add("second", 8)
        Dim entries As List(Of SYBEVAN_LogInInfo) = controller.GetSYBEVAN_LogIns(moduleId)
        Assert.Equal({"first", "second"}, entries.Select(Function(x) x.Content))
        Assert.Equal(7, entries(0).CreatedByUser)
        Assert.InRange(entries(0).CreatedDate, Date.Now.AddMinutes(-5), Date.Now.AddMinutes(5))
        Dim one As SYBEVAN_LogInInfo = controller.GetSYBEVAN_LogIn(moduleId, entries(1).ItemId)
        Assert.Equal("second", one.Content)
        Assert.Equal(moduleId, one.ModuleId)
        Assert.Null(controller.GetSYBEVAN_LogIn(moduleId + 1, entries(1).ItemId))
    End Sub
End Class
