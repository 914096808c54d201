-- Stand-in for the host database's own tables that the plug-in and the other stand-ins read.
Create Table t_User(FID int Primary Key, FName varchar(50) Not Null, FEmpID int Not Null Default 0);
Create Table t_itemclass(FItemClassID int Primary Key, FName varchar(50) Not Null);
Create Table t_item(FItemID int Primary Key, FItemClassID int Not Null, FNumber varchar(50) Not Null, FName varchar(100) Not Null, FParentID int Not Null Default 0, FDetail int Not Null Default 1, FNodeKey varchar(200) Not Null Default '');
Create Table t_OA_ReferOrg(FQueryType int Not Null, FQueryID varchar(50) Not Null, FBillID int Not Null, FIndex int Not Null, FCode varchar(50) Not Null, FName varchar(100) Not Null);
