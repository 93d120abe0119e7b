' Keeps one DAO database connection for the rest of the program to use. Set FileName and Password,
' then call OpenDB, which opens the file through the shared DAO engine. Every query method uses
' that one stored database object until CloseDB releases it. SQL can be run directly, opened as a
' read-only snapshot, or saved as a named query that is later opened or rewritten. Errors are
' shown in message boxes; some are then rethrown, and others come back as False or Nothing.
Option Strict Off
Option Explicit On

Imports DAO
Imports System.Runtime.InteropServices

<ProgId("DAOMgr_NET.DAOMgr")> Public Class DAOMgr
    Private m_sUser As String
    Private m_sPassWord As String
    Private m_sDBFileName As String

    Private m_pDAODB As DAO.Database

    Public Sub ExecuteSql(ByRef sql As String)
        ' dbFailOnError makes a failing statement raise an error and roll back its changes instead
        ' of failing silently.
        m_pDAODB.Execute(sql, RecordsetOptionEnum.dbFailOnError)
    End Sub

    Public Function GetRecordSetBySQL(ByRef sql As String) As DAO.Recordset
        Dim dbsQDef As QueryDef
        Dim dbsRst As DAO.Recordset
        ' An empty name makes a temporary QueryDef that is not saved in the database.
        dbsQDef = m_pDAODB.CreateQueryDef("", sql)
        dbsRst = dbsQDef.OpenRecordset(RecordsetTypeEnum.dbOpenSnapshot)
        GetRecordSetBySQL = dbsRst
    End Function

    Public Sub UpdateQuery(ByVal sQueryName As String, _
                           ByVal sSql As String, ByVal planTableName As String)
        Try
            'Update querydefs
            With m_pDAODB.QueryDefs(sQueryName)
                ' A query that does not report itself as Updatable keeps its old SQL, and no error
                ' is raised.
                If .Updatable Then
                    .SQL = sSql
                End If
            End With
        Catch ex As Exception
            MsgBox("Error in UpdateQuery. Error number: " & CStr(Err.Number) & _
                " Description: " & Err.Description, MsgBoxStyle.Information, "Update Query")
            Throw
        End Try
    End Sub
    '
    Public Sub CreatePermQueryDef(ByVal sQDefName As String, ByVal sSql As String)
        Dim dbq As QueryDef
        dbq = m_pDAODB.CreateQueryDef(sQDefName)
        dbq.SQL = sSql
        dbq = Nothing
    End Sub
    Public Function GetRecordSetByQDef(ByRef qdName As String) As DAO.Recordset

        Dim dbsRst As Recordset
        Try
            dbsRst = m_pDAODB.OpenRecordset(qdName, RecordsetTypeEnum.dbOpenSnapshot)
            GetRecordSetByQDef = dbsRst
        Catch ex As Exception
            ' Only this error gets an explanation for the user; any failure returns Nothing.
            If Err.Number = 3190 Then
                MsgBox("There are too many fields defined, uncheck some fields. This is a limitation of the microsoft jet engine.")
            End If
            GetRecordSetByQDef = Nothing
        End Try

    End Function

    Public Function OpenDB() As Boolean
        'Open the database
        On Error GoTo OpenDB_Error
        OpenDB = False

        ' The file is opened shared (not exclusive) and writable, with the password passed in the
        ' connect string.
        m_pDAODB = DAODBEngine_definst.OpenDatabase(m_sDBFileName, False, False, ";PWD=" & m_sPassWord)
        OpenDB = True
        Exit Function

OpenDB_Error:
        MsgBox("Error:" + vbCrLf + "An error occured while connecting to Access, Check the File" + vbCrLf + Err.Description, MsgBoxStyle.Exclamation)
    End Function
    Public Sub CloseDB()
        If Not m_pDAODB Is Nothing Then
            m_pDAODB.Close()
        End If
        ' Cleared even when already Nothing, so CloseDB can be called more than once.
        m_pDAODB = Nothing
    End Sub
    '
    '*****************************************************
    'Part 2: PROPERTIES
    '*****************************************************


    Property FileName() As String
        Get
            FileName = m_sDBFileName
        End Get
        Set(ByVal Value As String)
            m_sDBFileName = Value
        End Set
    End Property


    '
    'Password for the database
    '
    Property Password() As String
        Get
            Password = m_sPassWord
        End Get
        Set(ByVal Value As String)
            m_sPassWord = Value
        End Set
    End Property

    '
    'User for the Database
    '
    Property User() As String
        Get
            User = m_sUser
        End Get
        Set(ByVal Value As String)
            m_sUser = Value
        End Set
    End Property

    'General
    Private Sub Class_Terminate_Renamed()

    End Sub
End Class
