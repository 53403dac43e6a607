-- PatientTrackingSystem: the tables that the data adapters read and write (SQL Server).

CREATE TABLE [xStates] (
    [StateID] BIGINT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StateName] VARCHAR(50) NOT NULL
);
