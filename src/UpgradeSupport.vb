Option Strict Off
Option Explicit On

''' <summary>
''' Default instances of the COM libraries, as the VB6 upgrade left them: one object each, shared by
''' every module and the form.
''' </summary>
Module UpgradeSupport
	Friend Pit_COM_DLL_1FileSystem_definst As New Pit_COM_DLL_1.FileSystem
	Friend Pit_COM_DLL_1Dialogs_definst As New Pit_COM_DLL_1.Dialogs
	Friend PMBAS2Misc_definst As New PMBAS2.Misc
	Friend DAODBEngine_definst As New DAO.DBEngine
End Module
