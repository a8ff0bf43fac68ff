' Holds one shared DAO database engine, created when the module is first used.
Option Strict Off
Option Explicit On
Module UpgradeSupport

	Friend DAODBEngine_definst As New DAO.DBEngine

End Module
