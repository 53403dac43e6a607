Imports DeKlaritPatientTracking.Tests.EditableJob

''' <summary>
''' Patients and the measurements taken of them.
''' </summary>
Public Class PatientTests

    ''' <summary>
    ''' This inserts site 1 and patients 1 (Ann) and 2 (Bob) in a fresh database; the measurement
    ''' rows below refer to these keys.
    ''' </summary>
    Private Const TwoPatients As String =
        "INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1);" &
        "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Ann', 'Lee', 1, 1), ('Bob', 'Ng', 1, 1)"

    ''' <summary>
    ''' Only the first name and the site vary; every other column gets the same value, so the rows
    ''' differ in name and site alone.
    ''' </summary>
    Private Shared Function Patient(ByVal firstName As String, ByVal siteID As Long) As Dictionary(Of String, Object)
        Return Values("PatientFirstName", firstName, "PatientLastName", "Lee", "PatientDOB", #3/4/1960#, "PatientWeight", 80D,
                      "PatientReferralDate", #1/5/2026#, "PatientSleepStudyDate", #2/5/2026#, "PatientBMI", 27D, "PatientESS", 12D,
                      "PatientBerlinPos", 2D, "PatientAHI", 30D, "PatientIsActive", True, "SiteID", siteID)
    End Function

    <Fact>
    Public Sub ptPatient()
        TestDatabase.Create()
        TestDatabase.Execute("INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1), ('South', 1)")
        Dim adapter As IptPatientDataAdapter = New ptPatientDataAdapter()
        Dim newSet As Func(Of DataSet) = Function() New ptPatientDataSet()
        Dim newReader As Func(Of Object) = Function() New ptPatientDataReader()
        ' Four patients go in, two at each site: Ann and Dan at site 1, Bob and Cat at site 2.
        Dim keys As Object() = Run(adapter, newSet, newReader, "ptPatient", "PatientID", "PatientFirstName", "changed", GetType(ptPatientDataAdapter.ptPatientNotFoundException),
            Patient("Ann", 1), Patient("Bob", 2), Patient("Cat", 2), Patient("Dan", 1))
        ' Looking up by SiteID 2 must give Bob and Cat, in that order.
        ByIndex(adapter, newSet, newReader, "ptPatient", "SiteID", 2L, "PatientFirstName", "Bob", "Cat")
        ' An AHI row refers to the second patient, Bob, so deleting him is refused with the AHI
        ' exception.
        RefusesDeletingANamedRow(adapter, New ptPatientDataSet(), "ptPatient", keys(1),
            "INSERT INTO [ptPatientAHI] ([AHI], [PatientAHIDate], [PatientID]) VALUES (31, '2026-01-05', " & keys(1) & ")",
            GetType(ptPatientDataAdapter.ptPatientAHIInvalidDeleteException))
    End Sub

    ''' <summary>
    ''' The job of one kind of measurement: three taken of two patients, then one of a patient
    ''' that isn't there.
    ''' </summary>
    Private Shared Sub Measurement(ByVal adapter As Object, ByVal newSet As Func(Of DataSet), ByVal newReader As Func(Of Object), ByVal kind As String,
                                   ByVal notFound As Type, ByVal noPatient As Type)
        ' Patients 1 and 2 must exist before any measurement refers to them.
        TestDatabase.Execute(TwoPatients)
        Dim table As String = "ptPatient" & kind
        ' A new DataSet is built on each call just to read the measurement column's type, so the
        ' same integer is converted to whatever type that column holds.
        Dim amount As Func(Of Integer, Object) = Function(n) Convert.ChangeType(n, newSet().Tables(table).Columns(kind).DataType)
        ' For example, taken(2, 2) gives a value of 2, a date two days after the base date, and
        ' patient 2.
        Dim taken As Func(Of Integer, Long, Dictionary(Of String, Object)) =
            Function(n, patientID) Values(kind, amount(n), "Patient" & kind & "Date", #1/5/2026#.AddDays(n), "PatientID", patientID)
        ' Four readings go in: keys follow this order, with two readings for each patient.
        ' amount(9) takes the place that the text changed takes in the other tests.
        Run(adapter, newSet, newReader, table, "Patient" & kind & "ID", kind, amount(9), notFound, taken(1, 1), taken(2, 2), taken(3, 2), taken(4, 1))
        ' Patient 2 holds the readings from taken(2, 2) and taken(3, 2), so the lookup gives
        ' amounts 2 and 3.
        ByIndex(adapter, newSet, newReader, table, "PatientID", 2L, kind, amount(2), amount(3))
        Dim orphan As DataSet = newSet()
        ' The new row is added first and then filled through Rows(0).
        orphan.Tables(table).Rows.Add(orphan.Tables(table).NewRow())
        ' Patient 99 does not exist, since only patients 1 and 2 were inserted.
        For Each pair As KeyValuePair(Of String, Object) In taken(5, 99)
            orphan.Tables(table).Rows(0)(pair.Key) = pair.Value
        Next
        ' adapter is typed Object, so Update is bound at run time. The exception must be exactly
        ' the missing-patient type, not a subclass of it.
        Assert.IsType(noPatient, Record.Exception(Sub() adapter.Update(orphan)))
    End Sub

    <Fact>
    Public Sub ptPatientAHI()
        TestDatabase.Create()
        Measurement(New ptPatientAHIDataAdapter(), Function() New ptPatientAHIDataSet(), Function() New ptPatientAHIDataReader(), "AHI",
            GetType(ptPatientAHIDataAdapter.ptPatientAHINotFoundException), GetType(ptPatientAHIDataAdapter.ptPatientForeignKeyNotFoundException))
    End Sub

    <Fact>
    Public Sub ptPatientBMI()
        TestDatabase.Create()
        Measurement(New ptPatientBMIDataAdapter(), Function() New ptPatientBMIDataSet(), Function() New ptPatientBMIDataReader(), "BMI",
            GetType(ptPatientBMIDataAdapter.ptPatientBMINotFoundException), GetType(ptPatientBMIDataAdapter.ptPatientForeignKeyNotFoundException))
    End Sub

    <Fact>
    Public Sub ptPatientBerlinPos()
        TestDatabase.Create()
        Measurement(New ptPatientBerlinPosDataAdapter(), Function() New ptPatientBerlinPosDataSet(), Function() New ptPatientBerlinPosDataReader(), "BerlinPos",
            GetType(ptPatientBerlinPosDataAdapter.ptPatientBerlinPosNotFoundException), GetType(ptPatientBerlinPosDataAdapter.ptPatientForeignKeyNotFoundException))
    End Sub

    <Fact>
    Public Sub ptPatientESS()
        TestDatabase.Create()
        Measurement(New ptPatientESSDataAdapter(), Function() New ptPatientESSDataSet(), Function() New ptPatientESSDataReader(), "ESS",
            GetType(ptPatientESSDataAdapter.ptPatientESSNotFoundException), GetType(ptPatientESSDataAdapter.ptPatientForeignKeyNotFoundException))
    End Sub

End Class
