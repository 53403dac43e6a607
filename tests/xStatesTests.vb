''' <summary>
''' Integration tests that run the states data adapter and reader against a test database, which
''' each test recreates with TestDatabase.Create before doing anything else. SaveStates inserts rows
''' through an adapter Update and returns the same data set, so the tests can read the keys the save
''' assigned. The tests cover editing, deleting, the Fill variants, paging, rejecting a stale edit,
''' and discarding a whole Update when an updating handler throws.
''' </summary>
Public Class xStatesTests

    Private Shared Function SaveStates(ByVal ParamArray names As String()) As xStatesDataSet
        Dim states As New xStatesDataSet()
        For Each name As String In names
            states.xStates.AddxStatesRow(name)
        Next
        Dim adapter As IxStatesDataAdapter = New xStatesDataAdapter()
        adapter.Update(states)
        Return states
    End Function

    <Fact>
    Public Sub SavesChangesDeletesAndReadsStates()
        TestDatabase.Create()
        Dim saved As xStatesDataSet = SaveStates("Victoria", "Queensland", "Tasmania")
        ' The IDs keep insertion order: ids(0) is Victoria, ids(1) Queensland and ids(2) Tasmania.
        Dim ids As Long() = saved.xStates.Cast(Of xStatesDataSet.xStatesRow)().Select(Function(r) r.StateID).ToArray()
        Assert.True(ids.All(Function(id) id > 0))

        Dim adapter As IxStatesDataAdapter = New xStatesDataAdapter()
        ' A rename and a delete go through one Update call, so that call must apply both modified
        ' and deleted rows.
        saved.xStates.FindByStateID(ids(0)).StateName = "New South Wales"
        saved.xStates.FindByStateID(ids(2)).Delete()
        adapter.Update(saved)

        Dim all As New xStatesDataSet()
        adapter.Fill(all)
        Assert.Equal({"New South Wales", "Queensland"}, all.xStates.Cast(Of xStatesDataSet.xStatesRow)().Select(Function(r) r.StateName))
        Assert.Equal(2, adapter.GetRecordCount())

        Dim one As New xStatesDataSet()
        Assert.True(adapter.FillByStateID(one, ids(1)))
        Assert.Equal("Queensland", one.xStates(0).StateName)
        ' A missing key makes FillByStateID return False, while Fill with an ID throws
        ' xStatesNotFoundException.
        Assert.False(adapter.FillByStateID(New xStatesDataSet(), ids(2)))
        Assert.Throws(Of xStatesDataAdapter.xStatesNotFoundException)(Sub() adapter.Fill(New xStatesDataSet(), ids(2)))

        Dim page As New xStatesDataSet()
        ' With two stored rows, the arguments 1 and 5 give only the second row, Queensland.
        adapter.FillPage(page, 1, 5)
        Assert.Equal(ids(1), page.xStates(0).StateID)
        Assert.Equal(1, page.xStates.Count)

        Dim reader As New xStatesDataReader()
        Assert.Equal({"New South Wales", "Queensland"}, TestDatabase.ReadColumn(reader.Open(), "StateName"))
        reader.Close()
        reader = New xStatesDataReader()
        Assert.Equal({"Queensland"}, TestDatabase.ReadColumn(reader.OpenByStateID(ids(1)), "StateName"))
        reader.Close()
    End Sub

    <Fact>
    Public Sub RefusesAChangeToARowAnotherAdapterChangedMeanwhile()
        TestDatabase.Create()
        Dim id As Long = SaveStates("Victoria").xStates(0).StateID
        Dim mine As New xStatesDataSet()
        Dim theirs As New xStatesDataSet()
        Dim adapter As IxStatesDataAdapter = New xStatesDataAdapter()
        ' Both sets load the same row, so after theirs is saved, the original value in mine is out
        ' of date.
        adapter.Fill(mine, id)
        adapter.Fill(theirs, id)

        theirs.xStates(0).StateName = "Queensland"
        adapter.Update(theirs)
        mine.xStates(0).StateName = "Tasmania"

        ' The stale edit is refused, and the stored name stays Queensland.
        Assert.Throws(Of xStatesDataAdapter.xStatesDataChangedException)(Sub() adapter.Update(mine))
        Dim stored As New xStatesDataSet()
        adapter.Fill(stored, id)
        Assert.Equal("Queensland", stored.xStates(0).StateName)
    End Sub

    <Fact>
    Public Sub AnUpdatingHandlerThatThrowsUndoesTheWholeUpdate()
        TestDatabase.Create()
        Dim adapter As New xStatesDataAdapter()
        AddHandler adapter.xStatesUpdating, Sub(sender, e)
                                                If e.Row.StateName = "Bad" Then Throw New InvalidOperationException()
                                            End Sub
        Dim states As New xStatesDataSet()
        states.xStates.AddxStatesRow("Good")
        states.xStates.AddxStatesRow("Bad")
        Assert.Throws(Of InvalidOperationException)(Sub() adapter.Update(states))
        ' A count of zero shows that the Good row, saved in the same Update before the throw, was
        ' not kept either.
        Assert.Equal(0, adapter.GetRecordCount())
    End Sub

End Class
