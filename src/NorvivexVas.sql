-- NorvivexVas: the personnel table that frmMain.RefreshPersonnel reads.
CREATE TABLE tblIMS_CompanyPerson (
    iId int NOT NULL PRIMARY KEY,
    chpfName nvarchar(50) NULL,
    chName nvarchar(50) NOT NULL,
    bC bit NOT NULL,
    iCId int NOT NULL
);
