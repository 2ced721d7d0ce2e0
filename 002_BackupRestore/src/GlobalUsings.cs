// The files name some types under more than one name; each name below is the one type it stands for.
global using DDMInclusionType = BackupRestore.BackupSpecification.DDMIncludeMode;
global using IncludeDDM = BackupRestore.BackupSpecification.DDMIncludeMode;
global using SFPAuthenticationResult = BackupRestore.SFP.UserAuthentication.ResultCode;
