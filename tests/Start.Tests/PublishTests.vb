Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports Newtonsoft.Json.Linq
Imports PublishToArcGISOnline
Imports Xunit

' The portal stand-in on a free port for this class's tests; 009 finds it through PORTAL_URL.
Public Class PortalStandIn
    Implements IDisposable
    ''' <summary>
    ''' Url is the sharing root that Post, SignIn and the tests build request paths on. Files is the
    ''' folder handed to Portal.exe; the publish test reads an uploaded item back from it as
    ''' Files\itemId\name, and Dispose deletes it.
    ''' </summary>
    Public ReadOnly Url, Files As String
    Private ReadOnly m_process As Process

    ''' <summary>
    ''' Picks a free loopback port, starts Portal.exe under mono on that port with Files, waits for
    ''' its first output line, then sets PORTAL_URL so the code under test reaches this process. As
    ''' a class fixture, one instance serves every test in PublishTests.
    ''' </summary>
    Public Sub New()
        ' Port 0 makes the system choose a free port. The listener is stopped right away so the
        ' child process can bind that port itself.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Files = Path.Combine(Path.GetTempPath(), "portal-test-" & port)
        m_process = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(Path.GetDirectoryName(GetType(PortalStandIn).Assembly.Location), "Portal.exe")}"" {port} ""{Files}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the child writes its first line, which is taken as the sign that it is
        ' listening. Requests sent before then could be refused.
        m_process.StandardOutput.ReadLine()
        ' The rest of the output is drained in the background, so the child never stalls on a full
        ' redirected pipe. The task is not awaited.
        m_process.StandardOutput.BaseStream.CopyToAsync(Stream.Null)
        Url = $"http://127.0.0.1:{port}/sharing"
        ' This sets the variable for the whole process, so any code reading PORTAL_URL resolves to
        ' this instance.
        Environment.SetEnvironmentVariable("PORTAL_URL", Url)
    End Sub

    ''' <summary>
    ''' Sends f=json plus the values taken two at a time as name and value, then parses the reply as
    ''' JSON. For example, Post("/generateToken", "username", "ann", "password", "pw") posts f=json,
    ''' username=ann and password=pw to Url/generateToken. An odd number of values fails on the last
    ''' pair.
    ''' </summary>
    Public Function Post(path As String, ParamArray values As String()) As JObject
        Dim form As New NameValueCollection From {{"f", "json"}}
        For i = 0 To values.Length - 1 Step 2 : form.Add(values(i), values(i + 1)) : Next
        Return JObject.Parse(Text.Encoding.UTF8.GetString(New WebClient().UploadValues(Url & path, form)))
    End Function

    ''' <summary>
    ''' Every sign-in here uses the password "pw". The reply's token field is returned as text.
    ''' </summary>
    Public Function SignIn(user As String) As String
        Return Post("/generateToken", "username", user, "password", "pw")("token").ToString()
    End Function

    ''' <summary>
    ''' The process is killed and waited for before Files is deleted recursively, so the folder is
    ''' no longer held by the child.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_process.Kill()
        m_process.WaitForExit()
        Directory.Delete(Files, True)
    End Sub
End Class

''' <summary>
''' Each test uses its own user name (a random planner, ann, bob, cy), which keeps items and folders
''' apart on the one shared portal.
''' </summary>
Public Class PublishTests
    Implements IClassFixture(Of PortalStandIn)
    Private ReadOnly m_portal As PortalStandIn
    ''' <summary>
    ''' xUnit builds a new PublishTests for each test, so this Content client is shared only by the
    ''' calls within one test.
    ''' </summary>
    Private ReadOnly m_content As New Content()

    Public Sub New(portal As PortalStandIn)
        m_portal = portal
    End Sub

    ' Publish Plan signs in, packages the plan geography and adds it to the folder typed, with its title, summary and tags as typed, shared to the group checked.
    <Fact>
    Public Sub PublishPlanPutsThePackageInTheChosenFolderWithTagsSharedToTheGroup()
        ' Gives TEMP a value when the environment has none, pointing it at the runtime's temp
        ' folder.
        If Environment.GetEnvironmentVariable("TEMP") Is Nothing Then Environment.SetEnvironmentVariable("TEMP", Path.GetTempPath())
        ' The host is assembled by hand: main window, registered parts, then started extensions.
        ' This makes the Generic Districting Extension exist without a plan being opened.
        Dim app As New ESRI.ArcGIS.Framework.Application()
        app.MainWindow = New HostStandIn.MainForm(app)
        HostStandIn.Program.RegisterParts()
        HostStandIn.Program.StartExtensions(app)
        ' No plan opening yet: a plan geography layer in the focus map and the plan that names it.
        Dim factory As New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory()
        ' Creates a new personal geodatabase with a unique name in the temp folder and opens it as
        ' a feature workspace.
        Dim ws As IFeatureWorkspace = factory.OpenFromFile(factory.Create(Path.GetTempPath(), "publish" & Guid.NewGuid().ToString("N"), Nothing, 0).PathName, 0)
        Dim fields As New Fields()
        ' This field order fixes the indexes written at 189: DIST_ID is 2, DISTRICT is 3 and
        ' SHAPE_Area is 4.
        For Each f In {New Field With {.Name = "OBJECTID", .Type = esriFieldType.esriFieldTypeOID}, New Field With {.Name = "SHAPE", .Type = esriFieldType.esriFieldTypeGeometry},
                       New Field With {.Name = "DIST_ID", .Type = esriFieldType.esriFieldTypeInteger}, New Field With {.Name = "DISTRICT", .Type = esriFieldType.esriFieldTypeString, .Length = 20},
                       New Field With {.Name = "SHAPE_Area", .Type = esriFieldType.esriFieldTypeDouble}}
            fields.AddField(f)
        Next
        Dim planGeog = ws.CreateFeatureClass("North_PlanGeog", fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "SHAPE", "")
        For d = 1 To 2
            Dim shape As New Polygon()
            ' District d is a circle of radius 4 centred at (10d, 0). District 1 spans x 6 to 14
            ' and district 2 spans 16 to 24, so they do not touch. SHAPE_Area stores π·16, which
            ' is πr² for r = 4.
            shape.SetCircle(New ESRI.ArcGIS.Geometry.Point With {.X = d * 10, .Y = 0}, 4)
            Dim feature = planGeog.CreateFeature()
            feature.Shape = shape
            feature.Value(2) = d : feature.Value(3) = "District " & d : feature.Value(4) = Math.PI * 16
            feature.Store()
        Next
        Dim stats As New Fields()
        stats.AddField(New Field With {.Name = "DIST_ID", .Type = esriFieldType.esriFieldTypeInteger})
        stats.AddField(New Field With {.Name = "POPULATION", .Type = esriFieldType.esriFieldTypeInteger})
        ws.CreateTable("North_Stats", stats, Nothing, Nothing, "")
        DirectCast(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.AddLayer(New FeatureLayer With {.Name = "North", .FeatureClass = planGeog})
        Dim plan As esriDistGenPlan.IPlanProperties = New esriDistGenPlan.Plan()
        plan.PlanName = "North" : plan.PlanGeogTable = "North_PlanGeog" : plan.PlanStatsTable = "North_Stats"
        plan.DistrictCaption = "DISTRICT" : plan.ColorsXML = "<colors/>" : plan.SymbologyType = 2
        Dim ext As pelvaVan.IDxExtension = app.FindExtensionByName("Generic Districting Extension")
        ' The extension is handed the plan, the workspace and validity directly, then enabled, so
        ' SharePlanPackage sees an open plan.
        ext.Plan = plan : ext.Workspace = ws : ext.IsValid = True
        DirectCast(ext, ESRI.ArcGIS.esriSystem.IExtensionConfig).State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled

        Dim user = "planner" & Guid.NewGuid().ToString("N").Substring(0, 6)
        ' The user creates the group Council; its id is what GetItemGroups must return once
        ' publishing has shared to it.
        Dim groupId = m_portal.Post("/community/createGroup", "token", m_portal.SignIn(user), "title", "Council")("group")("id").ToString()
        Dim unexpected As New List(Of String)
        ' Windows already open (other tests' dockable windows) are not this publish's.
        Dim before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        ' The sign-in and publish dialogs run inside OnClick's call, so this WinForms timer,
        ' ticking every 300 ms from their message loop, fills them in. Tag "seen" marks a form as
        ' handled, so a later tick does not fill or close it again.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   For Each form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Tag Is Nothing AndAlso Not before.Contains(f)).ToList()
                                       form.Tag = "seen"
                                       ' Single fails the tick if a control name is missing or
                                       ' repeated.
                                       Dim c = Function(name As String) form.Controls.Find(name, True).Single()
                                       If form.Text = "Sign In" Then
                                           c("txtUsername").Text = user : c("txtPassword").Text = "pw"
                                           DirectCast(c("btnSignIn"), Button).PerformClick()
                                       ElseIf form.Text = "Publish Plan" Then
                                           ' The title, summary and tags carry &, #, +, % and a
                                           ' comma, so the checks at 242 show these reach the
                                           ' portal unaltered. The folder name is typed into the
                                           ' combo box.
                                           c("txtTitle").Text = "Roads & Rivers #1" : c("txtSummary").Text = "A+B = 100%"
                                           c("txtTags").Text = "districts, 2020" : c("cboFolder").Text = "Plans"
                                           DirectCast(c("lstGroups"), CheckedListBox).SetItemChecked(0, True)
                                           DirectCast(c("btnPublish"), Button).PerformClick()
                                       ElseIf form IsNot app.MainWindow AndAlso form.Text <> "Creating Layer Package" Then
                                           unexpected.Add(form.Text & ": " & CStr(form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(form)))
                                           form.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Dim command As ICommand = New zallaRa.SharePlanPackage()
        command.OnCreate(app)
        Assert.True(command.Enabled)
        command.OnClick()
        timer.Stop()

        Assert.Empty(unexpected)
        ' A fresh token is used to read the results back. UserFolders must hold exactly one folder
        ' named Plans.
        Dim token = m_portal.SignIn(user)
        m_content.RetrieveFolders(user, token)
        Dim folderId = m_content.UserFolders.Single(Function(f) f.Name = "Plans").Id
        ' Single requires that publishing added exactly one item to the folder.
        Dim stored = m_portal.Post($"/content/users/{user}/{folderId}", "token", token)("items").Single()
        Dim itemId = stored("id").ToString()
        Dim item = m_content.GetItem(token, itemId)
        Assert.Equal({"North.lpk", "Roads & Rivers #1", "districts, 2020", "A+B = 100%"}, {item.Name, item.Title, item.Tags, stored("description").ToString()})
        ' An item added without credits (by another client) comes back with empty credits.
        Dim other = m_portal.Post($"/content/users/{user}/addItem", "token", token, "name", "other.lpk", "tags", "a")("id").ToString()
        Assert.Equal("", m_content.GetItem(token, other).Credits)
        Assert.Equal(groupId, m_content.GetItemGroups(itemId, folderId, user, token))
        ' The package is a zip; its directory names the layer file and the shapefile.
        Dim package = File.ReadAllText(Path.Combine(m_portal.Files, itemId, "North.lpk"), Text.Encoding.GetEncoding(28591))
        Assert.StartsWith("PK", package)
        Assert.Contains("North.lyr", package)
        ' \d* allows a numeric suffix on the shapefile's name.
        Assert.Matches("commondata/North\d*\.shp", package)
    End Sub

    ' 009: a second add of an item the user has is refused with ItemExistsException.
    <Fact>
    Public Sub AddingAnItemThatExistsRaisesItemExistsException()
        Dim token = m_portal.SignIn("ann")
        Dim file = Path.GetTempFileName()
        ' The same name, user and file are added twice; only the second add must throw.
        m_content.AddItem("plan.lpk", "Plan", "", "", "", "", "Layer Package", "lpk", "a", "", False, "", "ann", token, file)
        Assert.Throws(Of ItemExistsException)(Sub() m_content.AddItem("plan.lpk", "Plan", "", "", "", "", "Layer Package", "lpk", "a", "", False, "", "ann", token, file))
    End Sub

    ' 009: an item shared to two groups lists both.
    <Fact>
    Public Sub SharingToGroupsListsTheGroupsOfTheItem()
        Dim token = m_portal.SignIn("bob")
        Dim groups = {"East", "West"}.Select(Function(t) m_portal.Post("/community/createGroup", "token", token, "title", t)("group")("id").ToString()).ToArray()
        Dim id = m_content.AddItem("shared.lpk", "Shared", "", "", "", "", "Layer Package", "lpk", "a", "", False, "", "bob", token, Path.GetTempFileName())
        ' The group ids are passed joined by commas. GetItemGroups must return them in the same
        ' order, joined by ", ".
        m_content.ShareItem(False, String.Join(",", groups), "bob", "", id, token)
        Assert.Equal(String.Join(", ", groups), m_content.GetItemGroups(id, "", "bob", token))
    End Sub

    ' 009: a folder made is listed, holds what is added to it, and its title cannot be taken twice.
    <Fact>
    Public Sub FoldersAreListedHoldTheirItemsAndTakeATitleOnce()
        Dim token = m_portal.SignIn("cy")
        ' CreateFolder returns the new folder's id, and as the last assert shows, returns "" when
        ' the title is already taken.
        Dim folderId = m_content.CreateFolder("Plans", "cy", token)
        m_content.AddItem("f.lpk", "F", "", "", folderId, "", "Layer Package", "lpk", "a", "", False, "", "cy", token, Path.GetTempFileName())
        m_content.RetrieveFolders("cy", token)
        Assert.Equal("Plans", m_content.UserFolders.Single(Function(f) f.Id = folderId).Name)
        Assert.Equal("f.lpk", m_portal.Post($"/content/users/cy/{folderId}", "token", token)("items").Single()("name").ToString())
        Assert.Equal("", m_content.CreateFolder("Plans", "cy", token))
    End Sub
End Class
