Imports System.Collections.Generic

''' <summary>
''' The job every editable object shares, called by name as a program written against any of the
''' adapter interfaces would: save rows, give the first the changed value, delete the last, then Fill (a plain
''' DataSet's too), Fill by key, FillBy(key), FillPage past the first page, GetRecordCount and one reader's Open
''' and OpenBy(key);
''' each write is told by the adapter's Updating and Updated events.
''' </summary>
Public Module EditableJob

    Private ReadOnly Told As New List(Of String)

    Private Sub Tell(ByVal sender As Object, ByVal e As EventArgs)
        Told.Add(CObj(e).StatementType.ToString())
    End Sub

    Private Sub Listen(ByVal adapter As Object, ByVal table As String)
        Told.Clear()
        For Each name As String In {table & "Updating", table & "Updated"}
            Dim handler As Reflection.EventInfo = adapter.GetType().GetEvent(name)
            handler.AddEventHandler(adapter, [Delegate].CreateDelegate(handler.EventHandlerType, GetType(EditableJob).GetMethod("Tell", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)))
        Next
    End Sub

    ''' <summary>
    ''' Runs the job and gives back the keys of the saved rows, the last one deleted.
    ''' </summary>
    Public Function Run(ByVal adapter As Object, ByVal newSet As Func(Of DataSet), ByVal newReader As Func(Of Object),
                        ByVal table As String, ByVal key As String, ByVal field As String, ByVal changed As Object,
                        ByVal notFound As Type, ByVal ParamArray rows As Dictionary(Of String, Object)()) As Object()
        Dim saved As DataSet = newSet()
        For Each values As Dictionary(Of String, Object) In rows
            Dim row As DataRow = saved.Tables(table).NewRow()
            For Each pair As KeyValuePair(Of String, Object) In values
                row(pair.Key) = pair.Value
            Next
            saved.Tables(table).Rows.Add(row)
        Next
        Listen(adapter, table)
        adapter.Update(saved)
        Assert.Equal(Enumerable.Repeat("Insert", 2 * rows.Length), Told)
        Told.Clear()
        Dim keys As Object() = saved.Tables(table).Rows.Cast(Of DataRow)().Select(Function(r) r(key)).ToArray()
        Dim last As Integer = keys.Length - 1
        saved.Tables(table).Rows.Find(keys(0))(field) = changed
        saved.Tables(table).Rows.Find(keys(last)).Delete()
        adapter.Update(saved)
        Assert.Equal({"Update", "Update", "Delete", "Delete"}, Told)

        Dim expected As New List(Of Object) From {changed}
        expected.AddRange(rows.Skip(1).Take(last - 1).Select(Function(r) r(field)))
        adapter.GetFillParameters()
        Dim all As DataSet = newSet()
        Assert.Equal(last, CInt(adapter.Fill(all)))
        Assert.Equal(expected, Column(all.Tables(table), field))
        Assert.Equal(all.Tables.Cast(Of DataTable)().ToArray(), CType(adapter.FillSchema(all, SchemaType.Source), DataTable()))
        Dim plain As New DataSet()
        Assert.Equal(last, CInt(adapter.Fill(plain)))
        Assert.Equal(expected, Column(plain.Tables(table), field))
        Assert.Equal(last, CInt(adapter.GetRecordCount()))

        Dim one As DataSet = newSet()
        Assert.True(CBool(CallByName(adapter, "FillBy" & key, CallType.Method, one, keys(1))))
        Assert.Equal({rows(1)(field)}, Column(one.Tables(table), field))
        Dim ex As Exception = Record.Exception(Sub() adapter.Fill(newSet(), keys(last)))
        Assert.IsType(notFound, ex)
        Dim page As DataSet = newSet()
        adapter.FillPage(page, 1, keys.Length)
        Assert.Equal(keys.Skip(1).Take(last - 1), Column(page.Tables(table), key))

        newReader().Dispose()
        Dim reader As Object = newReader()
        Dim first As IDataReader = reader.Open()
        Assert.Equal(expected, TestDatabase.ReadColumn(first, field))
        Assert.Equal({rows(1)(field)}, TestDatabase.ReadColumn(CallByName(reader, "OpenBy" & key, CallType.Method, keys(1)), field))
        Assert.True(first.IsClosed)
        reader.Close()
        Return keys
    End Function

    ''' <summary>
    ''' After the given statement makes a row of another table name the row with this key, deleting
    ''' it is refused with the given exception.
    ''' </summary>
    Public Sub RefusesDeletingANamedRow(ByVal adapter As Object, ByVal data As DataSet, ByVal table As String, ByVal key As Object,
                                        ByVal namingSql As String, ByVal refused As Type)
        adapter.Fill(data)
        TestDatabase.Execute(namingSql)
        data.Tables(table).Rows.Find(key).Delete()
        Assert.IsType(refused, Record.Exception(Sub() adapter.Update(data)))
    End Sub

    ''' <summary>
    ''' FillBy, FillPageBy (past the first row), GetRecordCountBy and the reader's OpenBy of one index
    ''' give the rows with these values of the field, in key order.
    ''' </summary>
    Public Sub ByIndex(ByVal adapter As Object, ByVal newSet As Func(Of DataSet), ByVal newReader As Func(Of Object), ByVal table As String,
                       ByVal index As String, ByVal value As Object, ByVal field As String, ByVal ParamArray expected As Object())
        Dim found As DataSet = newSet()
        CallByName(adapter, "FillBy" & index, CallType.Method, found, value)
        Assert.Equal(expected, Column(found.Tables(table), field))
        Dim page As DataSet = newSet()
        CallByName(adapter, "FillPageBy" & index, CallType.Method, page, value, 1, 5)
        Assert.Equal(expected.Skip(1), Column(page.Tables(table), field))
        Assert.Equal(expected.Length, CInt(CallByName(adapter, "GetRecordCountBy" & index, CallType.Method, value)))
        Dim reader As Object = newReader()
        Assert.Equal(expected, TestDatabase.ReadColumn(CallByName(reader, "OpenBy" & index, CallType.Method, value), field))
        reader.Close()
    End Sub

    Public Function Column(ByVal table As DataTable, ByVal name As String) As List(Of Object)
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) r(name)).ToList()
    End Function

    ''' <summary>
    ''' A row's values by column name, from name-value pairs.
    ''' </summary>
    Public Function Values(ByVal ParamArray pairs As Object()) As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            result(CStr(pairs(i))) = pairs(i + 1)
        Next
        Return result
    End Function

End Module
