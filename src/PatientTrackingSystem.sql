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

CREATE TABLE [ptPatientAHI] (
    [PatientAHIID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AHI] MONEY NULL,
    [PatientAHIDate] DATETIME NULL,
    [PatientID] BIGINT NOT NULL REFERENCES [ptPatient] ([PatientID])
);

CREATE TABLE [ptPatientBMI] (
    [PatientBMIID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BMI] MONEY NULL,
    [PatientBMIDate] DATETIME NULL,
    [PatientID] BIGINT NOT NULL REFERENCES [ptPatient] ([PatientID])
);

CREATE TABLE [ptPatientBerlinPos] (
    [PatientBerlinPosID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BerlinPos] INT NULL,
    [PatientBerlinPosDate] DATETIME NULL,
    [PatientID] BIGINT NOT NULL REFERENCES [ptPatient] ([PatientID])
);

CREATE TABLE [ptPatientESS] (
    [PatientESSID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ESS] MONEY NULL,
    [PatientESSDate] DATETIME NULL,
    [PatientID] BIGINT NOT NULL REFERENCES [ptPatient] ([PatientID])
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

CREATE TABLE [xAddressTypes] (
    [AddressTypeID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AddressTypeName] VARCHAR(50) NOT NULL,
    [AddressTypeShow] BIT NOT NULL
);

CREATE TABLE [xCountries] (
    [CountryID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CountryCode] VARCHAR(50) NOT NULL,
    [CountryName] VARCHAR(50) NOT NULL
);

CREATE TABLE [xPostcodes] (
    [PostcodeID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PostcodeNumber] VARCHAR(50) NOT NULL
);

CREATE TABLE [xSuburbs] (
    [SuburbID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SuburbName] VARCHAR(50) NOT NULL
);

CREATE TABLE [xAddresses] (
    [AddressID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AddressLine1] VARCHAR(50) NULL,
    [AddressLine2] VARCHAR(50) NULL,
    [SuburbID] BIGINT NOT NULL REFERENCES [xSuburbs] ([SuburbID]),
    [StateID] BIGINT NOT NULL REFERENCES [xStates] ([StateID]),
    [AddressTypeID] BIGINT NOT NULL REFERENCES [xAddressTypes] ([AddressTypeID]),
    [PostcodeID] BIGINT NOT NULL REFERENCES [xPostcodes] ([PostcodeID]),
    [CountryID] BIGINT NOT NULL REFERENCES [xCountries] ([CountryID]),
    [CompanyID] BIGINT NOT NULL REFERENCES [xCompanies] ([CompanyID])
);

CREATE TABLE [xSalutation] (
    [SalutationID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SalutationName] VARCHAR(50) NOT NULL
);

CREATE TABLE [xDepartment] (
    [DepartmentID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DepartmentCode] VARCHAR(50) NOT NULL,
    [DepartmentName] VARCHAR(50) NOT NULL,
    [DepartmentIsActive] BIT NOT NULL
);

CREATE TABLE [xContacts] (
    [ContactID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ContactCode] VARCHAR(50) NULL,
    [ContactPosition] VARCHAR(50) NULL,
    [ContactFirstName] VARCHAR(50) NULL,
    [ContactLastName] VARCHAR(50) NULL,
    [ContactInitials] VARCHAR(50) NULL,
    [ContactPhone1] VARCHAR(50) NULL,
    [ContactPhone2] VARCHAR(50) NULL,
    [ContactMobile] VARCHAR(50) NULL,
    [ContactFax] VARCHAR(50) NULL,
    [ContactEmail] VARCHAR(50) NULL,
    [ContactNote] VARCHAR(50) NULL,
    [ContactIsActive] BIT NOT NULL,
    [ContactPicture] IMAGE NULL,
    [SalutationID] BIGINT NOT NULL REFERENCES [xSalutation] ([SalutationID]),
    [CompanyID] BIGINT NOT NULL REFERENCES [xCompanies] ([CompanyID]),
    [DepartmentID] BIGINT NOT NULL REFERENCES [xDepartment] ([DepartmentID])
);

CREATE TABLE [xErrorLogging] (
    [LogId] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LogDescription] INT NULL,
    [LogDate] DATETIME NULL,
    [UserID] BIGINT NOT NULL REFERENCES [xUsers] ([UserID])
);

CREATE TABLE [xConfigurations] (
    [ConfigurationKey] VARCHAR(50) NOT NULL PRIMARY KEY,
    [ConfigurationValue] VARCHAR(250) NULL,
    [ConfigurationPC] VARCHAR(50) NULL
);

CREATE TABLE [xDefaults] (
    [DefaultID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DefaultKey] VARCHAR(50) NOT NULL,
    [DefaultValue] VARCHAR(255) NULL
);

CREATE TABLE [xLicenses] (
    [LicenseKey] VARCHAR(250) NOT NULL PRIMARY KEY,
    [LicenseValue] VARCHAR(250) NULL,
    [LicenseDate] DATETIME NULL
);

CREATE TABLE [xLicenseServer] (
    [LicenseServerKey] VARCHAR(250) NOT NULL PRIMARY KEY,
    [LicenseServerValue] VARCHAR(250) NULL,
    [LicenseServerDate] DATETIME NULL
);

CREATE TABLE [xStatus] (
    [StatusID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StatusName] VARCHAR(50) NOT NULL
);
