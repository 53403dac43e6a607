''' <summary>
''' The job every search shares, called by name as a program written against its interface would:
''' Fill, FillPage past the first row and GetRecordCount with the same filter arguments, the
''' reader's Open with them, and the Filter property narrowing the Fill and the count; a plain
''' DataSet's Fill then reuses the last arguments.
''' </summary>
Public Module SearchJob

    Public Sub Search(ByVal adapter As Object, ByVal newSet As Func(Of DataSet), ByVal newReader As Func(Of Object), ByVal table As String, ByVal field As String,
                      ByVal arguments As Object(), ByVal filter As String, ByVal ParamArray expected As Object())
        If TypeOf adapter Is IDataAdapter Then DirectCast(adapter, IDataAdapter).GetFillParameters()
        Dim found As DataSet = newSet()
        Assert.Equal(expected.Length, CInt(CallByName(adapter, "Fill", CallType.Method, New Object() {found}.Concat(arguments).ToArray())))
        Assert.Equal(expected, EditableJob.Column(found.Tables(table), field))
        Dim page As DataSet = newSet()
        CallByName(adapter, "FillPage", CallType.Method, New Object() {page}.Concat(arguments).Concat({1, 5}).ToArray())
        Assert.Equal(expected.Skip(1), EditableJob.Column(page.Tables(table), field))
        Assert.Equal(expected.Length, CInt(CallByName(adapter, "GetRecordCount", CallType.Method, arguments)))

        newReader().Dispose()
        Dim reader As Object = newReader()
        Dim first As IDataReader = CallByName(reader, "Open", CallType.Method, arguments)
        Assert.Equal(expected, TestDatabase.ReadColumn(CallByName(reader, "Open", CallType.Method, arguments), field))
        Assert.True(first.IsClosed)
        reader.Close()

        adapter.Filter = filter
        Dim filtered As DataSet = newSet()
        CallByName(adapter, "Fill", CallType.Method, New Object() {filtered}.Concat(arguments).ToArray())
        Assert.Equal(expected.Skip(1), EditableJob.Column(filtered.Tables(table), field))
        Assert.Equal(expected.Length - 1, CInt(CallByName(adapter, "GetRecordCount", CallType.Method, arguments)))
        Dim plain As New DataSet()
        Assert.Equal(expected.Length - 1, CInt(adapter.Fill(plain)))
        Assert.Equal(expected.Skip(1), EditableJob.Column(plain.Tables(table), field))
    End Sub

End Module
