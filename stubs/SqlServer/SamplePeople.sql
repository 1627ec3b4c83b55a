-- Sample people for the SQL Server stand-in's database.
INSERT INTO tblIMS_CompanyPerson (iId, chpfName, chName, bC, iCId) VALUES (1, 'Ali', 'Rezaei', 0, 2);
INSERT INTO tblIMS_CompanyPerson (iId, chpfName, chName, bC, iCId) VALUES (2, NULL, 'Karimi', 0, 2);
INSERT INTO tblIMS_CompanyPerson (iId, chpfName, chName, bC, iCId) VALUES (3, 'Sara', 'Ahmadi', 1, 2);
INSERT INTO tblIMS_CompanyPerson (iId, chpfName, chName, bC, iCId) VALUES (4, 'Reza', 'Moradi', 0, 3);
INSERT INTO tblIMS_CompanyPerson (iId, chpfName, chName, bC, iCId) VALUES (5, 'Maryam', 'Hosseini', 0, 2);
