-- PatientTrackingSystem: the tables that the data adapters read and write (SQL Server).

CREATE TABLE [xStates] (
    [StateID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StateName] VARCHAR(50) NOT NULL
);

CREATE TABLE [xPrivileges] (
    [PrivilegeID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PrivilegeLevel] INT NOT NULL,
    [PrivilegeDescription] VARCHAR(50) NOT NULL
);

CREATE TABLE [xUsers] (
    [UserID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserName] VARCHAR(50) NOT NULL,
    [UserPassword] VARCHAR(50) NOT NULL,
    [UserIsActive] BIT NOT NULL,
    [PrivilegeID] BIGINT NOT NULL REFERENCES [xPrivileges] ([PrivilegeID])
);

CREATE TABLE [xCompanyTypes] (
    [CompanyTypeID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyTypeName] VARCHAR(50) NOT NULL,
    [CompanyTypeShow] BIT NOT NULL
);

CREATE TABLE [xCompanies] (
    [CompanyID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyCode] VARCHAR(50) NOT NULL,
    [CompanyName] VARCHAR(50) NOT NULL,
    [CompanyABN] VARCHAR(50) NULL,
    [CompanyDate] DATETIME NULL,
    [CompanyIsActive] BIT NOT NULL,
    [CompanyNote] VARCHAR(50) NULL,
    [CompanyWebsite] VARCHAR(250) NULL,
    [CompanyTypeID] BIGINT NOT NULL REFERENCES [xCompanyTypes] ([CompanyTypeID])
);

CREATE TABLE [xAttachmentType] (
    [AttachmentTypeID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AttachmentTypeDescription] VARCHAR(50) NOT NULL,
    [AttachmentTypeIsActive] BIT NOT NULL
);

CREATE TABLE [xAttachment] (
    [AttachmentID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ForeignID] SMALLINT NOT NULL,
    [AttachmentFileName] VARCHAR(250) NOT NULL,
    [AttachmentTypeID] BIGINT NOT NULL REFERENCES [xAttachmentType] ([AttachmentTypeID])
);

CREATE TABLE [ptHumidifier] (
    [HumidifierID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [HumidifierName] VARCHAR(50) NOT NULL,
    [HumidifierActive] BIT NOT NULL
);

CREATE TABLE [ptMachine] (
    [MachineID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [MachineName] VARCHAR(50) NOT NULL,
    [MachineActive] BIT NOT NULL
);

CREATE TABLE [ptOutcome] (
    [OutcomeID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [OutcomeDescription] VARCHAR(250) NOT NULL,
    [OutcomeIsActive] BIT NOT NULL
);

CREATE TABLE [ptStage] (
    [StageID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StageDescription] VARCHAR(250) NOT NULL,
    [StageIsActive] BIT NOT NULL
);

CREATE TABLE [ptSite] (
    [SiteID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SiteDescription] VARCHAR(150) NOT NULL,
    [SiteIsActive] BIT NOT NULL
);

CREATE TABLE [ptPatient] (
    [PatientID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PatientFirstName] VARCHAR(50) NOT NULL,
    [PatientLastName] VARCHAR(50) NOT NULL,
    [PatientDOB] DATETIME NULL,
    [PatientSex] VARCHAR(50) NULL,
    [PatientWeight] MONEY NULL,
    [PatientReferralDate] DATETIME NULL,
    [PatientSleepStudyDate] DATETIME NULL,
    [PatientBMI] MONEY NULL,
    [PatientESS] MONEY NULL,
    [PatientBerlinPos] MONEY NULL,
    [PatientAHI] MONEY NULL,
    [PatientCurrentStage] VARCHAR(250) NULL,
    [PatientCurrentStageOutcome] VARCHAR(250) NULL,
    [PatientNotes] VARCHAR(500) NULL,
    [PatientIsActive] BIT NOT NULL,
    [PatientTherapyInfoSymptoms] VARCHAR(500) NULL,
    [PatientTherapyInfoMachineName] VARCHAR(50) NULL,
    [PatientTherapyInfoMachineSerial] VARCHAR(50) NULL,
    [PatientTherapyInfoMaskIssued] VARCHAR(50) NULL,
    [PatientTherapyInfoChinstrap] VARCHAR(50) NULL,
    [PatientTherapyInfoGeneralComment] VARCHAR(500) NULL,
    [SiteID] BIGINT NOT NULL REFERENCES [ptSite] ([SiteID])
);

CREATE TABLE [ptPatientStage] (
    [PatientStageID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PatientStageDate] DATETIME NULL,
    [PatientStageDueDate] DATETIME NULL,
    [PatientStageNote] VARCHAR(500) NULL,
    [PatientID] BIGINT NULL REFERENCES [ptPatient] ([PatientID]),
    [OutcomeID] BIGINT NULL REFERENCES [ptOutcome] ([OutcomeID]),
    [StageID] BIGINT NULL REFERENCES [ptStage] ([StageID])
);

CREATE TABLE [ptPatientTherapyInfo] (
    [PatientTherapyInfoID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PatientTherapyInfoDate] DATETIME NOT NULL,
    [PatientTherapyInfoESS] INT NULL,
    [PatientTherapyInfoAHI] INT NULL,
    [PatientTherapyBloodPressure] VARCHAR(25) NULL,
    [PatientTherapyInfoPressure] VARCHAR(50) NULL,
    [PatientTherapyInfoCompliance] INT NULL,
    [PatientTherapyInfoProblemLeak] BIT NULL,
    [PatientTherapyInfoSymptomReport] VARCHAR(500) NULL,
    [PatientTherapyCPAPSideEffects] VARCHAR(500) NULL,
    [PatientTherapyTechnicalComment] VARCHAR(500) NULL,
    [PatientTherapyPrescribedPressure] VARCHAR(50) NULL,
    [PatientTherapyMask] VARCHAR(500) NULL,
    [PatientTherapyChinstrap] VARCHAR(500) NULL,
    [PatientTherapyMachineSerial] VARCHAR(50) NULL,
    [PatientTherapyEquipmentDueDate] DATETIME NULL,
    [PatientTherapyPercentNights] MONEY NULL,
    [PatientTherapyOutcome] VARCHAR(500) NULL,
    [PatientTherapyReviewingClinician] VARCHAR(250) NULL,
    [PatientID] BIGINT NOT NULL REFERENCES [ptPatient] ([PatientID]),
    [HumidifierID] BIGINT NOT NULL REFERENCES [ptHumidifier] ([HumidifierID]),
    [MachineID] BIGINT NOT NULL REFERENCES [ptMachine] ([MachineID])
);
