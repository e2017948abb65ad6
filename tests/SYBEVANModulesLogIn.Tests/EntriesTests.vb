' The entries of a module through SYBEVAN_LogInController, as the portal calls it
' for its content, search, export and import, on the PostgreSQL schema; and the view's
' IActionable and Enabled members.
Imports DotNetNuke.Entities.Modules

Public Class EntriesTests

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so each test gets its own controller
    ''' and its own random moduleId.
    ''' </summary>
    Private ReadOnly controller As New SYBEVAN_LogInController
    ''' <summary>
    ''' Next's upper bound is exclusive, so moduleId is at most Integer.MaxValue - 1, and the
    ''' moduleId + 1 used below cannot overflow; ids of 100000 and up keep each test's rows apart in
    ''' the shared database.
    ''' </summary>
    Private ReadOnly moduleId As Integer = New Random().Next(100000, Integer.MaxValue)

    ''' <summary>
    ''' Only ModuleId, Content and CreatedByUser are given; the tests expect the controller to
    ''' supply ItemId and CreatedDate.
    ''' </summary>
    Private Sub Add(ByVal content As String, ByVal userId As Integer)
        controller.AddSYBEVAN_LogIn(New SYBEVAN_LogInInfo With {.ModuleId = moduleId, .Content = content, .CreatedByUser = userId})
    End Sub

    <Fact>
    Public Sub AddedEntriesComeBackWithAuthorAndDateAndBlankOnesAreSkipped()
        Add("first", 7)
        ' Content of only whitespace is expected to be dropped, so just two entries come back, in
        ' the order they were added.
        Add("   ", 7)
        Add("second", 8)
        Dim entries As List(Of SYBEVAN_LogInInfo) = controller.GetSYBEVAN_LogIns(moduleId)
        Assert.Equal({"first", "second"}, entries.Select(Function(x) x.Content))
        Assert.Equal(7, entries(0).CreatedByUser)
        ' A ten-minute window around now allows for clock differences between the test machine and
        ' the database.
        Assert.InRange(entries(0).CreatedDate, Date.Now.AddMinutes(-5), Date.Now.AddMinutes(5))
        Dim one As SYBEVAN_LogInInfo = controller.GetSYBEVAN_LogIn(moduleId, entries(1).ItemId)
        Assert.Equal("second", one.Content)
        Assert.Equal(moduleId, one.ModuleId)
        ' Lookup is keyed by module as well as item, so a real ItemId under another module id
        ' gives Nothing.
        Assert.Null(controller.GetSYBEVAN_LogIn(moduleId + 1, entries(1).ItemId))
    End Sub

    <Fact>
    Public Sub UpdateChangesTheTextAndDeleteRemovesTheEntry()
        Add("old", 7)
        Dim item As SYBEVAN_LogInInfo = controller.GetSYBEVAN_LogIns(moduleId)(0)
        controller.UpdateSYBEVAN_LogIn(New SYBEVAN_LogInInfo With {.ModuleId = moduleId, .ItemId = item.ItemId, .Content = "new", .CreatedByUser = 9})
        ' A whitespace-only update is expected to leave the stored text unchanged, so "new"
        ' survives.
        controller.UpdateSYBEVAN_LogIn(New SYBEVAN_LogInInfo With {.ModuleId = moduleId, .ItemId = item.ItemId, .Content = " ", .CreatedByUser = 9})
        Assert.Equal("new", controller.GetSYBEVAN_LogIn(moduleId, item.ItemId).Content)
        controller.DeleteSYBEVAN_LogIn(moduleId, item.ItemId)
        Assert.Empty(controller.GetSYBEVAN_LogIns(moduleId))
    End Sub

    <Fact>
    Public Sub SearchGivesOneItemPerEntry()
        Add("hello", 7)
        Dim items As DotNetNuke.Services.Search.SearchItemInfoCollection = controller.GetSearchItems(New ModuleInfo With {.ModuleID = moduleId, .ModuleTitle = "Login"})
        Dim item As DotNetNuke.Services.Search.SearchItemInfo = Assert.Single(items)
        Dim id As Integer = controller.GetSYBEVAN_LogIns(moduleId)(0).ItemId
        ' Expected mapping: the module title becomes Title, the entry text fills both Description
        ' and Content, SearchKey is the ItemId as text, and GUID is "ItemId=" followed by the id.
        Assert.Equal({"Login", "hello", "hello", id.ToString(), "ItemId=" & id}, {item.Title, item.Description, item.Content, item.SearchKey, item.GUID})
        Assert.Equal(7, item.Author)
        Assert.Equal(moduleId, item.ModuleId)
    End Sub

    <Fact>
    Public Sub ExportedEntriesImportIntoAnotherModule()
        ' A module with no entries exports as an empty string, not as an empty root element.
        Assert.Equal("", controller.ExportModule(moduleId))
        Add("a < b & c", 7)
        Add("second", 7)
        Dim xml As String = controller.ExportModule(moduleId)
        ' Content is XML-escaped on export: "<" becomes "&lt;" and "&" becomes "&amp;".
        Assert.StartsWith("<SYBEVAN_LogIns><SYBEVAN_LogIn><content>a &lt; b &amp; c</content></SYBEVAN_LogIn>", xml)
        ' The user id passed to import (5) becomes the author of each imported entry, whatever the
        ' exported entries had.
        controller.ImportModule(moduleId + 1, xml, "01.00.00", 5)
        Dim imported As List(Of SYBEVAN_LogInInfo) = controller.GetSYBEVAN_LogIns(moduleId + 1)
        Assert.Equal({"a < b & c", "second"}, imported.Select(Function(x) x.Content))
        Assert.Equal(5, imported(0).CreatedByUser)
    End Sub

    <Fact>
    Public Sub ViewHasNoModuleActionsAndIsEnabledByThePortalsConfig()
        Dim view As New ViewSYBEVAN_LogIn
        Assert.Empty(view.ModuleActions)
        Assert.False(view.Enabled)
    End Sub
End Class
