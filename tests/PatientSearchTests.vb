''' <summary>
''' The searches over patients, their stages, measurements and therapy.
''' </summary>
Public Class PatientSearchTests

    ''' <summary>
    ''' Five patients, two sites; stages, measurements and therapy of Ann (1), Bob (2) and Dan (4).
    ''' </summary>
    Private Const Clinic As String =
        "INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1), ('South', 1);" &
        "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientCurrentStage], [PatientCurrentStageOutcome], [PatientIsActive], [SiteID]) VALUES " &
        "('Ann', 'Lee', 'Referral', 'Open', 1, 1), ('Bob', 'Ng', 'Referral', 'Open', 1, 2), ('Cat', 'Lee', 'Referral', 'Open', 0, 1), ('Dan', 'Lee', 'Study', 'Open', 1, 1), ('Eve', 'Lee', 'Referral', 'Open', 1, 1);" &
        "INSERT INTO [ptStage] ([StageDescription], [StageIsActive]) VALUES ('Referral', 1);" &
        "INSERT INTO [ptOutcome] ([OutcomeDescription], [OutcomeIsActive]) VALUES ('Open', 1);" &
        "INSERT INTO [ptPatientStage] ([PatientID], [StageID], [OutcomeID], [PatientStageNote]) VALUES (1, 1, 1, 'first'), (2, 1, 1, 'second'), (1, 1, 1, 'third'), (4, 1, 1, 'fourth');" &
        "INSERT INTO [ptPatientAHI] ([PatientID], [AHI], [PatientAHIDate]) VALUES (1, 10, '2026-01-05'), (2, 20, '2026-01-06'), (1, 30, '2026-01-07');" &
        "INSERT INTO [ptPatientBMI] ([PatientID], [BMI], [PatientBMIDate]) VALUES (1, 10, '2026-01-05'), (2, 20, '2026-01-06'), (1, 30, '2026-01-07');" &
        "INSERT INTO [ptPatientBerlinPos] ([PatientID], [BerlinPos], [PatientBerlinPosDate]) VALUES (1, 1, '2026-01-05'), (2, 2, '2026-01-06'), (1, 3, '2026-01-07');" &
        "INSERT INTO [ptPatientESS] ([PatientID], [ESS], [PatientESSDate]) VALUES (1, 10, '2026-01-05'), (2, 20, '2026-01-06'), (1, 30, '2026-01-07');" &
        "INSERT INTO [ptMachine] ([MachineName], [MachineActive]) VALUES ('M1', 1);" &
        "INSERT INTO [ptHumidifier] ([HumidifierName], [HumidifierActive]) VALUES ('H1', 1);" &
        "INSERT INTO [ptPatientTherapyInfo] ([PatientID], [MachineID], [HumidifierID], [PatientTherapyInfoDate], [PatientTherapyMask], [PatientTherapyEquipmentDueDate]) VALUES " &
        "(1, 1, 1, '2026-01-05', 'mask 1', '2026-01-01'), (2, 1, 1, '2026-01-06', 'mask 2', '2026-03-01'), (4, 1, 1, '2026-01-07', 'mask 3', '2025-12-01'), (1, 1, 1, '2026-01-08', 'mask 4', '2025-11-01')"

    <Fact>
    Public Sub vwPatientFindsActivePatientsByNameStageOutcomeAndSite()
        TestDatabase.Create()
        TestDatabase.Execute(Clinic)
        ' Worked through: Lee leaves Ann, Cat, Dan and Eve. Ref drops Dan, whose stage is Study,
        ' and Op keeps the rest. Nor keeps all three, since each is at site 1, and True drops the
        ' inactive Cat, which leaves Ann and Eve. The empty first-name text passes every patient.
        Search(New vwPatientDataAdapter(), Function() New vwPatientDataSet(), Function() New vwPatientDataReader(), "ptPatient", "PatientFirstName",
            {"", "Lee", "Ref", "Op", "Nor", True}, "TM1.[PatientID] <> 1", "Ann", "Eve")
    End Sub

    <Fact>
    Public Sub vwPatientStageFindsTheStagesOfActivePatientsByNameAndSiteLatestFirst()
        TestDatabase.Create()
        TestDatabase.Execute(Clinic)
        ' The stage rows in key order are first (Ann), second (Bob), third (Ann) and fourth (Dan).
        ' Bob is named Ng and is at South, so he drops out, and Cat and Eve have no stages. The
        ' rest come back newest first: keys 4, 3 and 1.
        Search(New vwPatientStageDataAdapter(), Function() New vwPatientStageDataSet(), Function() New vwPatientStageDataReader(), "ptPatientStage", "PatientStageNote",
            {"", "Lee", "Nor", True}, "TM1.[PatientStageID] <> 4", "fourth", "third", "first")
    End Sub

    <Fact>
    Public Sub vwPatientStageByPatientIDFindsOnePatientsStagesLatestFirst()
        TestDatabase.Create()
        TestDatabase.Execute(Clinic)
        ' Patient 1 owns stage keys 1 and 3, which come back newest first as third, then first.
        Search(New vwPatientStageByPatientIDDataAdapter(), Function() New vwPatientStageByPatientIDDataSet(), Function() New vwPatientStageByPatientIDDataReader(), "ptPatientStage", "PatientStageNote",
            {1}, "TM1.[PatientStageID] <> 3", "third", "first")
    End Sub

    <Fact>
    Public Sub vwPatientAHIFindsOnePatientsMeasurementsLatestFirst()
        TestDatabase.Create()
        TestDatabase.Execute(Clinic)
        ' Patient 1 has AHI 10 on the earlier date (key 1) and 30 on the later one (key 3), so
        ' newest first gives 30 and then 10. Bob's 20 is left out.
        Search(New vwPatientAHIDataAdapter(), Function() New vwPatientAHIDataSet(), Function() New vwPatientAHIDataReader(), "ptPatientAHI", "AHI",
            {1L}, "TM1.[PatientAHIID] <> 3", 30D, 10D)
    End Sub

    <Fact>
    Public Sub vwPatientBMIFindsOnePatientsMeasurementsLatestFirst()
        TestDatabase.Create()
        TestDatabase.Execute(Clinic)
        ' The BMI rows have the same shape and numbers as the AHI rows, so the result is again 30
        ' and then 10.
        Search(New vwPatientBMIDataAdapter(), Function() New vwPatientBMIDataSet(), Function() New vwPatientBMIDataReader(), "ptPatientBMI", "BMI",
            {1L}, "TM1.[PatientBMIID] <> 3", 30D, 10D)
    End Sub

    <Fact>
    Public Sub vwPatientBerlinPosFindsOnePatientsMeasurementsLatestFirst()
        TestDatabase.Create()
        TestDatabase.Execute(Clinic)
        ' Patient 1's readings are 1 and 3, newest first. They are given as Integer literals,
        ' where the other measurements use Decimal ones.
        Search(New vwPatientBerlinPosDataAdapter(), Function() New vwPatientBerlinPosDataSet(), Function() New vwPatientBerlinPosDataReader(), "ptPatientBerlinPos", "BerlinPos",
            {1L}, "TM1.[PatientBerlinPosID] <> 3", 3, 1)
    End Sub

    <Fact>
    Public Sub vwPatientESSFindsOnePatientsMeasurementsLatestFirst()
        TestDatabase.Create()
        TestDatabase.Execute(Clinic)
        ' Patient 1's ESS readings are 10 and 30, returned newest first as 30 and then 10.
        Search(New vwPatientESSDataAdapter(), Function() New vwPatientESSDataSet(), Function() New vwPatientESSDataReader(), "ptPatientESS", "ESS",
            {1L}, "TM1.[PatientESSID] <> 3", 30D, 10D)
    End Sub

    <Fact>
    Public Sub vwPatientTherapyInfoFindsOnePatientsTherapy()
        TestDatabase.Create()
        TestDatabase.Execute(Clinic)
        ' Patient 1's therapy rows, keys 1 and 4, come back in ascending key order, unlike the
        ' newest-first measurement searches.
        Search(New vwPatientTherapyInfoDataAdapter(), Function() New vwPatientTherapyInfoDataSet(), Function() New vwPatientTherapyInfoDataReader(), "ptPatientTherapyInfo", "PatientTherapyMask",
            {1L}, "TM1.[PatientTherapyInfoID] <> 1", "mask 1", "mask 4")
    End Sub

    <Fact>
    Public Sub vwPatientLostEquipmentFindsEquipmentPastItsDueDate()
        TestDatabase.Create()
        TestDatabase.Execute(Clinic)
        ' VB date literals are read month first. Masks 1, 3 and 4 are due before the given day and
        ' mask 2 after it, so rows of patients 1 and 4 both come back, in key order.
        Search(New vwPatientLostEquipmentDataAdapter(), Function() New vwPatientLostEquipmentDataSet(), Function() New vwPatientLostEquipmentDataReader(), "ptPatientTherapyInfo", "PatientTherapyMask",
            {#2/1/2026#}, "TM1.[PatientTherapyInfoID] <> 1", "mask 1", "mask 3", "mask 4")
    End Sub

End Class
