Imports System.IO
Imports System.Security
Imports Microsoft.Win32
Imports elneVo.NetUserId
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI


''' <summary>
''' Admin user name and password held for callers; the constructor seeds only the user name from
''' InitMain.g_AdminUser, and the password is stored only when AdminPassword is set.
''' </summary>
Public Class DxAdmin_ado
        Private m_pAdminUser As String
        Private m_pAdminPassword As String
        ''' <summary>
        ''' Path of the Access file that ConnectLocalAdmin opens through the Jet provider.
        ''' </summary>
        Private m_pFileName As String
        ''' <summary>
        ''' Server and instance go into the SERVER and INSTANCE properties of the SDE workspace
        ''' connections below.
        ''' </summary>
        Private m_pServerName As String
        Private m_pServerInstance As String
        ''' <summary>
        ''' ODBC data source name placed after DSN= in the SDEORACLE and blob connection strings.
        ''' </summary>
        Private m_pDataSource As String
        Private m_pDataProvider As String
        ''' <summary>
        ''' Connection opened by ConnectLocalAdmin and shared by Execute and ExecuteSql; Nothing
        ''' means no connection has been made or DisconnectLocalAdmin has dropped it.
        ''' </summary>
        Private m_pConnection As OleDb.OleDbConnection
        ''' <summary>
        ''' Path of the personal geodatabase; the constructor does not seed it, so DXWSPath must be
        ''' set before GetADOWSString, the PERSONAL connection strings or the personal workspace
        ''' methods can give a usable path.
        ''' </summary>
        Private m_sDXWSPath As String
        Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\DatabaseManager\dbmdist\DxAdmin.cls"

        ''' <summary>
        ''' Builds an OLE DB string from the global provider and DXWSPath; provider P and path X
        ''' give "Provider=P; Data Source=X", the same text the PERSONAL branches below produce.
        ''' </summary>
        Public Function GetADOWSString() As String
            Dim PersonalDBFileName As String
            PersonalDBFileName = "DistPlans1.mdb"
            GetADOWSString = "Provider=" & InitMain.g_DataProvider & "; Data Source=" & (m_sDXWSPath)

        End Function
        ''' <summary>
        ''' Runs a statement that returns no rows; m_pConnection must already be open through
        ''' ConnectLocalAdmin, because ExecuteNonQuery does not open it.
        ''' </summary>
        Private Sub Execute(ByRef sql As String)
            'Simply run the sql statement against connected database.
            Dim command As New OleDb.OleDbCommand(sql, m_pConnection)
            command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Loads every row the query returns into a new DataTable; Fill opens a closed connection
        ''' for the call and closes it again, so only an existing m_pConnection is required.
        ''' </summary>
        Private Function ExecuteSql(ByRef sql As String) As DataTable
            'Return a DataTable that contains a DataSet result from this query.
            Dim theDataTable As New DataTable
            Dim adapter As New OleDb.OleDbDataAdapter(sql, m_pConnection)
            adapter.Fill(theDataTable)
            Return theDataTable
        End Function

        ''' <summary>
        ''' Reports only whether a connection object exists, not whether it is open;
        ''' DisconnectLocalAdmin sets the field back to Nothing, which turns this check False.
        ''' </summary>
        Private Function IsConnected() As Boolean
            If Not m_pConnection Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Opens m_pConnection on the Access file named by FileName with the Jet 4.0 provider;
        ''' returns True on success, and on any error shows the message box and returns False.
        ''' </summary>
        Private Function ConnectLocalAdmin() As Boolean
            On Error GoTo L0

            m_pConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & m_pFileName)
            m_pConnection.Open()
            ConnectLocalAdmin = True
            Exit Function

L0:
            MsgBox("Error: DistDBM" & vbCrLf & _
                   "An error occured while connecting to local DxAdmin DB, Check the File" & vbCrLf & _
                   Err.Description, MsgBoxStyle.Exclamation)

            ConnectLocalAdmin = False
        End Function

        ''' <summary>
        ''' Closes and drops the connection; with no connection it only leaves the field Nothing.
        ''' </summary>
        Private Sub DisconnectLocalAdmin()
            If Not m_pConnection Is Nothing Then
                m_pConnection.Close()
            End If
            m_pConnection = Nothing
        End Sub

        Public WriteOnly Property App() As ESRI.ArcGIS.Framework.IApplication
            Set(ByVal value As ESRI.ArcGIS.Framework.IApplication)

            End Set
        End Property

        Public Property FileName() As String
            Get
                FileName = m_pFileName
            End Get

            Set(ByVal value As String)
                m_pFileName = value
            End Set
        End Property

        Public WriteOnly Property AdminPassword() As String
            Set(ByVal value As String)
                m_pAdminPassword = value
            End Set
        End Property

        Public Property AdminUser() As String
            Get
                AdminUser = m_pAdminUser
            End Get

            Set(ByVal value As String)
                m_pAdminUser = value
            End Set
        End Property


        Public Property ServerName() As String
            Get
                ServerName = m_pServerName
            End Get

            Set(ByVal value As String)
                m_pServerName = value
            End Set
        End Property

        Public Property ServerInstance() As String
            Get
                ServerInstance = m_pServerInstance
            End Get

            Set(ByVal value As String)
                m_pServerInstance = value
            End Set
        End Property

        Public Property DataSource() As String
            Get
                DataSource = m_pDataSource
            End Get

            Set(ByVal value As String)
                m_pDataSource = value
            End Set
        End Property

        Public Property DataProvider() As String
            Get
                DataProvider = m_pDataProvider
            End Get

            Set(ByVal value As String)
                m_pDataProvider = value
            End Set
        End Property

        Public Property DXWSPath() As String
            Get
                DXWSPath = m_sDXWSPath
            End Get

            Set(ByVal value As String)
                m_sDXWSPath = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the string for the dx account: an ODBC DSN string for SDEORACLE, the provider and
        ''' DXWSPath string for PERSONAL, and Nothing for any other g_DxVersion value.
        ''' </summary>
        Public Function GetDxAdminConnectString() As String
            'encoded names for all the users
            Dim sDXUser As String = "dx"
            Dim sDXPassword As String = "<DX_PASSWORD>"

            Dim ConString As String = Nothing

            If InitMain.g_DxVersion = "SDEORACLE" Then
                ConString = "DSN=" & m_pDataSource & ";UID=" & sDXUser & ";PWD=" & sDXPassword
            ElseIf InitMain.g_DxVersion = "PERSONAL" Then
                ConString = "Provider=" & InitMain.g_DataProvider & "; Data Source=" & (m_sDXWSPath)
            End If
            Return ConString
        End Function

        ''' <summary>
        ''' Always the DSN form for the dxdata account whatever g_DxVersion holds, so a PERSONAL
        ''' setup still gets an ODBC string here.
        ''' </summary>
        Public Function GetDxBlobConnectString() As String
            'encoded names for all the users
            Dim sDXUser As String = "dxdata"
            Dim sDXPassword As String = "<DXDATA_PASSWORD>"
            'for ADO and RDO open by odbc
            Dim ConString As String
            ConString = "DSN=" & m_pDataSource & ";UID=" & sDXUser & ";PWD=" & sDXPassword
            Return ConString
        End Function

        ''' <summary>
        ''' Same branching as GetDxAdminConnectString, but with the dxdata account in the SDEORACLE
        ''' case.
        ''' </summary>
        Public Function GetDxDataConnectString() As String
            'encoded names for all the users
            Dim sDXUser As String = "dxdata"
            Dim sDXPassword As String = "<DXDATA_PASSWORD>"

            Dim ConString As String = Nothing

            If InitMain.g_DxVersion = "SDEORACLE" Then
                ConString = "DSN=" & m_pDataSource & ";UID=" & sDXUser & ";PWD=" & sDXPassword
            ElseIf InitMain.g_DxVersion = "PERSONAL" Then
                ConString = "Provider=" & InitMain.g_DataProvider & "; Data Source=" & (m_sDXWSPath)
            End If
            Return ConString
        End Function

        ''' <summary>
        ''' Uses the current Windows user id from NetUserId as both user and password in the
        ''' SDEORACLE case; for PERSONAL the string carries no user, and other versions get Nothing.
        ''' </summary>
        Public Function GetDxUserConnectString() As String
            'encoded names for all the users
            Dim sDXUser As String
            sDXUser = NetUserId.GetNTUserID
            Dim sDXPassword As String = sDXUser

            Dim ConString As String = Nothing

            If InitMain.g_DxVersion = "SDEORACLE" Then
                ConString = "DSN=" & m_pDataSource & ";UID=" & sDXUser & ";PWD=" & sDXPassword
            ElseIf InitMain.g_DxVersion = "PERSONAL" Then
                ConString = "Provider=" & InitMain.g_DataProvider & "; Data Source=" & (m_sDXWSPath)
            End If
            Return ConString
        End Function

        ''' <summary>
        ''' Opens the data geodatabase: an Access workspace at DXWSPath for PERSONAL, and for every
        ''' other g_DxVersion value an SDE workspace on ServerName and ServerInstance as dxdata
        ''' against the SDE.DEFAULT version.
        ''' </summary>
        Public Function GetDxDataWorkspace() As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pWorkspaceFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
            Dim iPropertySet As ESRI.ArcGIS.esriSystem.IPropertySet
            iPropertySet = New ESRI.ArcGIS.esriSystem.PropertySet

            If InitMain.g_DxVersion = "PERSONAL" Then
                pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
                iPropertySet.SetProperty("DATABASE", m_sDXWSPath)
            Else
                pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.SdeWorkspaceFactory
                'connect to the backend with the user id and password.

                'encoded names for all the users
                Dim sDXUser As String = "dxdata"
                Dim sDXPassword As String = "<DXDATA_PASSWORD>"
                iPropertySet.SetProperty("SERVER", m_pServerName)
                iPropertySet.SetProperty("INSTANCE", m_pServerInstance)
                iPropertySet.SetProperty("USER", sDXUser)
                iPropertySet.SetProperty("PASSWORD", sDXPassword)
                iPropertySet.SetProperty("VERSION", "SDE.DEFAULT")
            End If
            'connect to the database.
            pWorkspace = pWorkspaceFactory.Open(iPropertySet, 0)
            ' Errors from Open are not handled here and reach the caller, unlike
            ' GetDxUserWorkspace, which reports them and returns Nothing.
            GetDxDataWorkspace = pWorkspace
        End Function

        ''' <summary>
        ''' Like GetDxDataWorkspace, except that the PERSONAL branch opens the Access file named by
        ''' sDBName instead of DXWSPath; the SDE branch ignores sDBName.
        ''' </summary>
        Public Function GetDxWorkspace(ByVal sDBName As String) As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pWorkspaceFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory

            Dim iPropertySet As ESRI.ArcGIS.esriSystem.IPropertySet

            iPropertySet = New ESRI.ArcGIS.esriSystem.PropertySet
            If InitMain.g_DxVersion = "PERSONAL" Then
                pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
                iPropertySet.SetProperty("DATABASE", sDBName)
            Else
                'connect to the backend with the user id and password.
                pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.SdeWorkspaceFactory

                Dim sDXUser As String = "dxdata"
                Dim sDXPassword As String = "<DXDATA_PASSWORD>"
                iPropertySet.SetProperty("SERVER", m_pServerName)
                iPropertySet.SetProperty("INSTANCE", m_pServerInstance)
                iPropertySet.SetProperty("USER", sDXUser)
                iPropertySet.SetProperty("PASSWORD", sDXPassword)
                iPropertySet.SetProperty("VERSION", "SDE.DEFAULT")

            End If

            'connect to the database.
            pWorkspace = pWorkspaceFactory.Open(iPropertySet, 0)

            GetDxWorkspace = pWorkspace

            ' Clearing the locals does not affect the returned workspace, which the function
            ' result still references.
            pWorkspace = Nothing
            pWorkspaceFactory = Nothing

            iPropertySet = Nothing

        End Function

        ''' <summary>
        ''' Because sDBMS is set to "PERSONAL" just below, this opens the Access workspace at
        ''' DXWSPath whatever g_DxVersion holds; on any error it shows a message and returns
        ''' Nothing.
        ''' </summary>
        Public Function GetDxUserWorkspace() As ESRI.ArcGIS.Geodatabase.IWorkspace
            On Error GoTo ErrLine

            Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pWorkspaceFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
            Dim iPropertySet As ESRI.ArcGIS.esriSystem.IPropertySet
            Dim sDBMS As String
            sDBMS = "PERSONAL"
            iPropertySet = New ESRI.ArcGIS.esriSystem.PropertySet

            'connect to DX database in PERSONAL GEODATABASE 
            If sDBMS = "PERSONAL" Then
                pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
                iPropertySet.SetProperty("DATABASE", m_sDXWSPath)
            Else
                MsgBox("some is wrong")
                'connect to the backend with the user id and password.
                pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.SdeWorkspaceFactory
                Dim sDXUser As String
                sDXUser = NetUserId.GetNTUserID
                Dim sDXPassword As String = sDXUser
                iPropertySet.SetProperty("SERVER", m_pServerName)
                iPropertySet.SetProperty("INSTANCE", m_pServerInstance)
                iPropertySet.SetProperty("USER", sDXUser)
                iPropertySet.SetProperty("PASSWORD", sDXPassword)
                iPropertySet.SetProperty("VERSION", "SDE.DEFAULT")
            End If
            'connect to the database.
            pWorkspace = pWorkspaceFactory.Open(iPropertySet, 0)

            GetDxUserWorkspace = pWorkspace

            Exit Function
ErrLine:

            MsgBox("Error in GetDxUserWorkspace. " & "Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Get User Workspace")

        End Function

        ''' <summary>
        ''' Copies the shared settings from InitMain into the fields at construction; the properties
        ''' can overwrite them afterwards, and an error only shows a message, leaving the remaining
        ''' fields unset.
        ''' </summary>
        Private Sub Class_Initialize_Renamed()
            On Error GoTo ErrorLine

            m_pFileName = InitMain.g_FileName
            m_pAdminUser = InitMain.g_AdminUser
            m_pServerName = InitMain.g_ServerName
            m_pServerInstance = InitMain.g_ServerInstance
            m_pDataSource = InitMain.g_DataSource
            m_pDataProvider = InitMain.g_DataProvider
            Exit Sub

ErrorLine:
            MsgBox("Error in Class_Initialize. " & "Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Initialize Class")
        End Sub

        ''' <summary>
        ''' Runs the initialisation so each new instance starts from the current InitMain globals.
        ''' </summary>
        Public Sub New()
            Class_Initialize_Renamed()
        End Sub

        Private Sub Class_Terminate_Renamed()
        End Sub

    End Class
