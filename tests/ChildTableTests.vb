''' <summary>
''' The editable tables that name rows of other tables, with their by-index fills.
''' </summary>
Public Class ChildTableTests

    ''' <summary>
    ''' The test starts from a fresh database with two attachment types. It saves four attachments,
    ''' renames the first and deletes the fourth, then checks the three that are left through every
    ''' fill, count and reader path. The third argument of AddxAttachmentRow is the type: the first
    ''' row names type 1 and the other three name type 2.
    ''' </summary>
    <Fact>
    Public Sub xAttachmentSavesChangesDeletesFillsByIndexAndReads()
        TestDatabase.Create()
        ' The two types get keys 1 and 2 in the new database, and the rows below name them
        ' directly.
        TestDatabase.Execute("INSERT INTO [xAttachmentType] ([AttachmentTypeDescription], [AttachmentTypeIsActive]) VALUES ('Letter', 1);" &
                             "INSERT INTO [xAttachmentType] ([AttachmentTypeDescription], [AttachmentTypeIsActive]) VALUES ('Scan', 1)")
        Dim adapter As IxAttachmentDataAdapter = New xAttachmentDataAdapter()
        Dim saved As New xAttachmentDataSet()
        saved.xAttachment.AddxAttachmentRow(7, "a.pdf", 1)
        saved.xAttachment.AddxAttachmentRow(7, "b.pdf", 2)
        saved.xAttachment.AddxAttachmentRow(8, "c.pdf", 2)
        saved.xAttachment.AddxAttachmentRow(8, "d.pdf", 2)
        ' Update writes the four inserts and puts the keys the database assigned back into the
        ' rows, where Keys then reads them.
        adapter.Update(saved)
        ' Keys is taken before any Delete, because reading a deleted row's values throws. From
        ' here on the array maps each row's position to its key.
        Dim ids As Long() = Keys(saved)
        saved.xAttachment.FindByAttachmentID(ids(0)).AttachmentFileName = "letter.pdf"
        saved.xAttachment.FindByAttachmentID(ids(3)).Delete()
        ' The second Update sends only the two pending changes: one update and one delete.
        adapter.Update(saved)

        Dim all As New xAttachmentDataSet()
        adapter.Fill(all)
        ' Fill returns rows in key order, so the renamed first row leads and the deleted fourth
        ' row is absent.
        Assert.Equal({"letter.pdf", "b.pdf", "c.pdf"}, all.xAttachment.Cast(Of xAttachmentDataSet.xAttachmentRow)().Select(Function(r) r.AttachmentFileName))
        Assert.Equal(3, adapter.GetRecordCount())
        Dim one As New xAttachmentDataSet()
        ' FillBy reports found or not as a Boolean. Fill with a key instead throws on a missing
        ' row, as the next assertion shows with the deleted key.
        Assert.True(adapter.FillByAttachmentID(one, ids(1)))
        Assert.Equal("b.pdf", one.xAttachment(0).AttachmentFileName)
        Assert.Throws(Of xAttachmentDataAdapter.xAttachmentNotFoundException)(Sub() adapter.Fill(New xAttachmentDataSet(), ids(3)))
        Dim page As New xAttachmentDataSet()
        ' FillPage takes a zero-based start row and a page size. Of the three rows, starting at 1
        ' and taking 1 gives only the second.
        adapter.FillPage(page, 1, 1)
        Assert.Equal({ids(1)}, Keys(page))

        Dim byType As New xAttachmentDataSet()
        ' Type 2 was named by rows two to four; with the fourth deleted, two remain.
        adapter.FillByAttachmentTypeID(byType, 2)
        Assert.Equal({ids(1), ids(2)}, Keys(byType))
        Dim typePage As New xAttachmentDataSet()
        ' The indexed page takes the value first, then the start and the size. Skipping 1 of the
        ' two type-2 rows and taking up to 5 leaves only the third row.
        adapter.FillPageByAttachmentTypeID(typePage, 2, 1, 5)
        Assert.Equal({ids(2)}, Keys(typePage))
        Assert.Equal(2, adapter.GetRecordCountByAttachmentTypeID(2))

        Dim reader As New xAttachmentDataReader()
        Assert.Equal({"letter.pdf", "b.pdf", "c.pdf"}, TestDatabase.ReadColumn(reader.Open(), "AttachmentFileName"))
        reader.Close()
        reader = New xAttachmentDataReader()
        Assert.Equal({"b.pdf"}, TestDatabase.ReadColumn(reader.OpenByAttachmentID(ids(1)), "AttachmentFileName"))
        reader.Close()
        reader = New xAttachmentDataReader()
        ' OpenByAttachmentTypeID gives the same two rows as the type fill, in key order.
        Assert.Equal({"b.pdf", "c.pdf"}, TestDatabase.ReadColumn(reader.OpenByAttachmentTypeID(2), "AttachmentFileName"))
        reader.Close()

        Dim orphan As New xAttachmentDataSet()
        ' Type 99 does not exist, so Update raises the adapter's own type foreign key exception.
        ' The count stays 3 afterwards, so none of the orphan row was written.
        orphan.xAttachment.AddxAttachmentRow(9, "e.pdf", 99)
        Assert.Throws(Of xAttachmentDataAdapter.xAttachmentTypeForeignKeyNotFoundException)(Sub() adapter.Update(orphan))
        Assert.Equal(3, adapter.GetRecordCount())
    End Sub

    ''' <summary>
    ''' The same job runs for patient stages. The row arguments are patient, stage, two dates,
    ''' outcome and note: patients 1,1,2,2, stages 1,2,2,1 and outcomes 1,2,2,1 for the four rows.
    ''' </summary>
    <Fact>
    Public Sub ptPatientStageSavesChangesDeletesFillsByIndexAndReads()
        TestDatabase.Create()
        TestDatabase.Execute("INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1);" &
                             "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Ann', 'Lee', 1, 1);" &
                             "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Bob', 'Ng', 1, 1);" &
                             "INSERT INTO [ptStage] ([StageDescription], [StageIsActive]) VALUES ('Referral', 1);" &
                             "INSERT INTO [ptStage] ([StageDescription], [StageIsActive]) VALUES ('Study', 1);" &
                             "INSERT INTO [ptOutcome] ([OutcomeDescription], [OutcomeIsActive]) VALUES ('Done', 1);" &
                             "INSERT INTO [ptOutcome] ([OutcomeDescription], [OutcomeIsActive]) VALUES ('Open', 1)")
        Dim adapter As IptPatientStageDataAdapter = New ptPatientStageDataAdapter()
        Dim saved As New ptPatientStageDataSet()
        saved.ptPatientStage.AddptPatientStageRow(1, 1, #1/5/2026#, #2/5/2026#, 1, "first")
        saved.ptPatientStage.AddptPatientStageRow(1, 2, #3/5/2026#, #4/5/2026#, 2, "second")
        saved.ptPatientStage.AddptPatientStageRow(2, 2, #3/6/2026#, #4/6/2026#, 2, "third")
        saved.ptPatientStage.AddptPatientStageRow(2, 1, #3/7/2026#, #4/7/2026#, 1, "fourth")
        adapter.Update(saved)
        Dim ids As Long() = Keys(saved)
        saved.ptPatientStage.FindByPatientStageID(ids(0)).PatientStageNote = "changed"
        saved.ptPatientStage.FindByPatientStageID(ids(3)).Delete()
        adapter.Update(saved)

        Dim all As New ptPatientStageDataSet()
        adapter.Fill(all)
        Assert.Equal({"changed", "second", "third"}, all.ptPatientStage.Cast(Of ptPatientStageDataSet.ptPatientStageRow)().Select(Function(r) r.PatientStageNote))
        ' The second row's PatientStageDate comes back equal to the third argument it was added
        ' with.
        Assert.Equal(#3/5/2026#, all.ptPatientStage.FindByPatientStageID(ids(1)).PatientStageDate)
        Assert.Equal(3, adapter.GetRecordCount())
        Dim one As New ptPatientStageDataSet()
        Assert.True(adapter.FillByPatientStageID(one, ids(1)))
        Assert.Equal("second", one.ptPatientStage(0).PatientStageNote)
        Assert.Throws(Of ptPatientStageDataAdapter.ptPatientStageNotFoundException)(Sub() adapter.Fill(New ptPatientStageDataSet(), ids(3)))
        Dim page As New ptPatientStageDataSet()
        ' Starting at row 2 of three with a page of 5 returns only the last remaining row.
        adapter.FillPage(page, 2, 5)
        Assert.Equal({ids(2)}, Keys(page))

        ' Patient 1 owns the first two rows. Patient 2 owned the third and the deleted fourth, so
        ' OpenByPatientID(2) below finds one row.
        Assert.Equal({ids(0), ids(1)}, Keys(Filled(New ptPatientStageDataSet(), Sub(d) adapter.FillByPatientID(d, 1))))
        ' Skipping 1 of patient 1's two rows leaves the second.
        Assert.Equal({ids(1)}, Keys(Filled(New ptPatientStageDataSet(), Sub(d) adapter.FillPageByPatientID(d, 1, 1, 5))))
        Assert.Equal(2, adapter.GetRecordCountByPatientID(1))
        Assert.Equal({ids(1), ids(2)}, Keys(Filled(New ptPatientStageDataSet(), Sub(d) adapter.FillByStageID(d, 2))))
        ' Start 0 with size 1 takes the first of stage 2's two rows.
        Assert.Equal({ids(1)}, Keys(Filled(New ptPatientStageDataSet(), Sub(d) adapter.FillPageByStageID(d, 2, 0, 1))))
        ' Stage 1 was named by the first and fourth rows; after the delete, one is left.
        Assert.Equal(1, adapter.GetRecordCountByStageID(1))
        Assert.Equal({ids(0)}, Keys(Filled(New ptPatientStageDataSet(), Sub(d) adapter.FillByOutcomeID(d, 1))))
        ' Outcome 2 has rows two and three; skipping one leaves the third.
        Assert.Equal({ids(2)}, Keys(Filled(New ptPatientStageDataSet(), Sub(d) adapter.FillPageByOutcomeID(d, 2, 1, 5))))
        Assert.Equal(2, adapter.GetRecordCountByOutcomeID(2))

        Dim reader As New ptPatientStageDataReader()
        Assert.Equal({"changed", "second", "third"}, TestDatabase.ReadColumn(reader.Open(), "PatientStageNote"))
        reader.Close()
        reader = New ptPatientStageDataReader()
        Assert.Equal({"second"}, TestDatabase.ReadColumn(reader.OpenByPatientStageID(ids(1)), "PatientStageNote"))
        reader.Close()
        reader = New ptPatientStageDataReader()
        Assert.Equal({"third"}, TestDatabase.ReadColumn(reader.OpenByPatientID(2), "PatientStageNote"))
        reader.Close()
        reader = New ptPatientStageDataReader()
        Assert.Equal({"changed"}, TestDatabase.ReadColumn(reader.OpenByStageID(1), "PatientStageNote"))
        reader.Close()
        reader = New ptPatientStageDataReader()
        Assert.Equal({"second", "third"}, TestDatabase.ReadColumn(reader.OpenByOutcomeID(2), "PatientStageNote"))
        reader.Close()

        Dim orphan As New ptPatientStageDataSet()
        ' Patient 1 and outcome 1 exist, so stage 99 is the only broken reference and the stage
        ' exception is the one expected.
        orphan.ptPatientStage.AddptPatientStageRow(1, 99, #1/5/2026#, #2/5/2026#, 1, "no stage")
        Assert.Throws(Of ptPatientStageDataAdapter.ptStageForeignKeyNotFoundException)(Sub() adapter.Update(orphan))
    End Sub

    ''' <summary>
    ''' Therapy info rows name a patient, a machine and a humidifier. Each array in the loop holds
    ''' those three keys in that order: machines 1,2,2,1 and humidifiers 1,2,1,2.
    ''' </summary>
    <Fact>
    Public Sub ptPatientTherapyInfoSavesChangesDeletesFillsByIndexAndReads()
        TestDatabase.Create()
        TestDatabase.Execute("INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1);" &
                             "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Ann', 'Lee', 1, 1);" &
                             "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Bob', 'Ng', 1, 1);" &
                             "INSERT INTO [ptMachine] ([MachineName], [MachineActive]) VALUES ('M1', 1);" &
                             "INSERT INTO [ptMachine] ([MachineName], [MachineActive]) VALUES ('M2', 1);" &
                             "INSERT INTO [ptHumidifier] ([HumidifierName], [HumidifierActive]) VALUES ('H1', 1);" &
                             "INSERT INTO [ptHumidifier] ([HumidifierName], [HumidifierActive]) VALUES ('H2', 1)")
        Dim adapter As IptPatientTherapyInfoDataAdapter = New ptPatientTherapyInfoDataAdapter()
        Dim saved As New ptPatientTherapyInfoDataSet()
        For Each visit As Long() In {New Long() {1, 1, 1}, New Long() {1, 2, 2}, New Long() {2, 2, 1}, New Long() {2, 1, 2}}
            Dim row As ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow = saved.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
            row.PatientID = visit(0)
            row.MachineID = visit(1)
            row.HumidifierID = visit(2)
            ' Count is read before the row is added, so row i (from 0) gets the base date plus i
            ' days and pressure "P" & i, giving P0 to P3.
            row.PatientTherapyInfoDate = #1/5/2026#.AddDays(saved.ptPatientTherapyInfo.Count)
            row.PatientTherapyInfoPressure = "P" & saved.ptPatientTherapyInfo.Count
            saved.ptPatientTherapyInfo.AddptPatientTherapyInfoRow(row)
        Next
        adapter.Update(saved)
        Dim ids As Long() = Keys(saved)
        ' Empty numeric fields read back as zero, so rows are changed as read, not as saved.
        saved = Filled(New ptPatientTherapyInfoDataSet(), Sub(d) adapter.Fill(d))
        saved.ptPatientTherapyInfo.FindByPatientTherapyInfoID(ids(0)).PatientTherapyInfoPressure = "changed"
        saved.ptPatientTherapyInfo.FindByPatientTherapyInfoID(ids(3)).Delete()
        adapter.Update(saved)

        Dim all As New ptPatientTherapyInfoDataSet()
        adapter.Fill(all)
        Assert.Equal({"changed", "P1", "P2"}, all.ptPatientTherapyInfo.Cast(Of ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow)().Select(Function(r) r.PatientTherapyInfoPressure))
        ' The second row was dated one day after the base by the Count offset above.
        Assert.Equal(#1/6/2026#, all.ptPatientTherapyInfo.FindByPatientTherapyInfoID(ids(1)).PatientTherapyInfoDate)
        Assert.Equal(3, adapter.GetRecordCount())
        Dim one As New ptPatientTherapyInfoDataSet()
        Assert.True(adapter.FillByPatientTherapyInfoID(one, ids(1)))
        Assert.Equal("P1", one.ptPatientTherapyInfo(0).PatientTherapyInfoPressure)
        Assert.Throws(Of ptPatientTherapyInfoDataAdapter.ptPatientTherapyInfoNotFoundException)(Sub() adapter.Fill(New ptPatientTherapyInfoDataSet(), ids(3)))
        ' Starting at 2 of the three rows leaves only the third.
        Assert.Equal({ids(2)}, Keys(Filled(New ptPatientTherapyInfoDataSet(), Sub(d) adapter.FillPage(d, 2, 5))))

        Assert.Equal({ids(0), ids(1)}, Keys(Filled(New ptPatientTherapyInfoDataSet(), Sub(d) adapter.FillByPatientID(d, 1))))
        Assert.Equal({ids(1)}, Keys(Filled(New ptPatientTherapyInfoDataSet(), Sub(d) adapter.FillPageByPatientID(d, 1, 1, 5))))
        ' Patient 2's only remaining row is the third.
        Assert.Equal(1, adapter.GetRecordCountByPatientID(2))
        Assert.Equal({ids(1), ids(2)}, Keys(Filled(New ptPatientTherapyInfoDataSet(), Sub(d) adapter.FillByMachineID(d, 2))))
        ' Machine 2 names rows two and three; start 1 with size 1 gives the third.
        Assert.Equal({ids(2)}, Keys(Filled(New ptPatientTherapyInfoDataSet(), Sub(d) adapter.FillPageByMachineID(d, 2, 1, 1))))
        ' Machine 1 was named by rows one and four; after the delete, one is left.
        Assert.Equal(1, adapter.GetRecordCountByMachineID(1))
        Assert.Equal({ids(0), ids(2)}, Keys(Filled(New ptPatientTherapyInfoDataSet(), Sub(d) adapter.FillByHumidifierID(d, 1))))
        ' Humidifier 1 names rows one and three; start 0 with size 1 gives the first.
        Assert.Equal({ids(0)}, Keys(Filled(New ptPatientTherapyInfoDataSet(), Sub(d) adapter.FillPageByHumidifierID(d, 1, 0, 1))))
        ' Humidifier 2 was named by rows two and four, so one row remains.
        Assert.Equal(1, adapter.GetRecordCountByHumidifierID(2))

        Dim reader As New ptPatientTherapyInfoDataReader()
        Assert.Equal({"changed", "P1", "P2"}, TestDatabase.ReadColumn(reader.Open(), "PatientTherapyInfoPressure"))
        reader.Close()
        reader = New ptPatientTherapyInfoDataReader()
        Assert.Equal({"P1"}, TestDatabase.ReadColumn(reader.OpenByPatientTherapyInfoID(ids(1)), "PatientTherapyInfoPressure"))
        reader.Close()
        reader = New ptPatientTherapyInfoDataReader()
        Assert.Equal({"P2"}, TestDatabase.ReadColumn(reader.OpenByPatientID(2), "PatientTherapyInfoPressure"))
        reader.Close()
        reader = New ptPatientTherapyInfoDataReader()
        Assert.Equal({"changed"}, TestDatabase.ReadColumn(reader.OpenByMachineID(1), "PatientTherapyInfoPressure"))
        reader.Close()
        reader = New ptPatientTherapyInfoDataReader()
        Assert.Equal({"P1"}, TestDatabase.ReadColumn(reader.OpenByHumidifierID(2), "PatientTherapyInfoPressure"))
        reader.Close()

        Dim orphan As New ptPatientTherapyInfoDataSet()
        ' NewptPatientTherapyInfoRow lets the pressure stay unset. Patient 1 and humidifier 1
        ' exist, so machine 99 is the only missing reference and its exception is the one
        ' expected.
        Dim stray As ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow = orphan.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
        stray.PatientID = 1
        stray.MachineID = 99
        stray.HumidifierID = 1
        stray.PatientTherapyInfoDate = #1/5/2026#
        orphan.ptPatientTherapyInfo.AddptPatientTherapyInfoRow(stray)
        Assert.Throws(Of ptPatientTherapyInfoDataAdapter.ptMachineForeignKeyNotFoundException)(Sub() adapter.Update(orphan))
    End Sub

    ''' <summary>
    ''' Runs the fill on the given DataSet and returns that same object, so a fill and the keys it
    ''' loaded fit in one expression.
    ''' </summary>
    Private Shared Function Filled(Of T As DataSet)(ByVal data As T, ByVal fill As Action(Of T)) As T
        fill(data)
        Return data
    End Function

    ''' <summary>
    ''' The keys, first column of the DataSet's table, in the order the rows were loaded.
    ''' </summary>
    Private Shared Function Keys(ByVal data As DataSet) As Long()
        ' Each first-column value goes through CLng, so that column must be numeric and the table
        ' must hold no deleted rows.
        Return data.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CLng(r(0))).ToArray()
    End Function

End Class
