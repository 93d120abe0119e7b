' Keeps one DAO database engine, created when the module is first used.
Option Strict Off
Friend Module UpgradeSupport
    Friend DAODBEngine_definst As DAO.DBEngine = New DAO.DBEngine()

End Module
