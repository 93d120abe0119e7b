Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports Xunit

Public Class PublicClassesTests
    ' The Locator tool's dialog refuses a key that is not in the plan (T99) and, opened again, given a unit's key, zooms the
    ' map to that unit (T5, the square (1,1)-(2,2)), widened to the window.
    <Fact>
    Public Sub LocatorToolRefusesAMissingKeyAndZoomsToTheUnitWhoseKeyIsTyped()
        Dim app As Application = TestPlan.OpenNewPlan(3, 2, 2)
        Dim locate As ICommand = app.GetCommand(GetType(zallaRa.Locate))
        Assert.True(locate.Enabled)
        Dim refused As String = Nothing
        Dim closeBox As EventHandler = Sub()
                                           Dim box As Form = System.Windows.Forms.Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                           If box Is Nothing Then Return
                                           refused = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                           box.Close()
                                       End Sub
        Dim keys As New Queue(Of String)({"T99", "T5"})
        Dim shown As Form = Nothing
        Dim drive As EventHandler = Sub()
                                        Dim dialog As Form = System.Windows.Forms.Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) f.Text = "Locator Tool" AndAlso f.Visible)
                                        If dialog Is Nothing Then Return
                                        RemoveHandler System.Windows.Forms.Application.Idle, drive
                                        AddHandler System.Windows.Forms.Application.Idle, closeBox
                                        shown = dialog
                                        dialog.Controls.Find("txtUnit", True)(0).Text = keys.Dequeue()
                                        DirectCast(dialog.Controls.Find("cmdLocate", True)(0), Button).PerformClick()
                                        RemoveHandler System.Windows.Forms.Application.Idle, closeBox
                                        dialog.Close()
                                    End Sub
        ' Each click shows the one dialog again: T99 on the first, T5 on the second.
        For i As Integer = 1 To 2
            AddHandler System.Windows.Forms.Application.Idle, drive
            locate.OnClick()
        Next
        ' The kept dialog is let go here: Mono would finalize it later against the host window its ShowDialog made owner.
        shown.Dispose()

        Assert.Equal("There is no unit T99 in the plan.", refused)
        Dim extent = DirectCast(app.Document, IMxDocument).ActiveView.Extent
        Assert.Equal({1.5, 1.0, 2.0}, {Math.Round((extent.XMin + extent.XMax) / 2, 9), extent.YMin, extent.YMax})
    End Sub

    ' Opening a plan records "Opened Plan" in its history through PlanManager.RecordPlanAction, as the extension calls it.
    <Fact>
    Public Sub OpeningAPlanWritesAHistoryEntry()
        Dim app As Application = TestPlan.OpenNewPlan(2, 1, 2)
        Dim plan As esriDistGenPlan.IPlanProperties = DirectCast(app.FindExtensionByName("Generic Districting Extension"), pelvaVan.IDxExtension).Plan

        Dim action = Xml.Linq.XElement.Parse(plan.History).Elements("Action").Last()
        Assert.Equal({"Opened Plan Plan1", elneVo.InitMain.g_sUserName}, {action.@desc, action.@user})
    End Sub

    ' The plan's folder zipped and unzipped into an empty folder (DxZipUtil); the plan XML the plan's row holds as a blob
    ' is retrieved to a file (DxBlobUtil_ado on the personal store).
    <Fact>
    Public Sub APlanFolderZipsAndUnzipsAndItsXmlBlobIsRetrieved()
        Dim app As Application = TestPlan.OpenNewPlan(2, 1, 2)
        Dim plan As esriDistGenPlan.IPlanProperties = DirectCast(app.FindExtensionByName("Generic Districting Extension"), pelvaVan.IDxExtension).Plan
        Dim sFolder As String = IO.Path.ChangeExtension(plan.PlanWorkspacePath, Nothing) & "_dxm"
        Dim zip As New elneVo.DxZipUtil, blob As New elneVo.DxBlobUtil_ado
        IO.Directory.CreateDirectory(sFolder & "_back")

        Assert.True(zip.DxZip(sFolder & ".zip", sFolder & "\"))
        Assert.True(zip.DxUnZip(sFolder & "_back\", sFolder & ".zip"))
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(sFolder, "Plan1.mxd")), IO.File.ReadAllBytes(IO.Path.Combine(sFolder & "_back", "Plan1.mxd")))
        blob.ServerConnectString = New elneVo.PlanWorkspace().GetADOWSString(plan.PlanWorkspacePath)
        blob.BlobTable = "DX_PLAN_DATA" : blob.BlobField = "PLAN_XML"
        Assert.True(blob.Retrieve(sFolder & ".xml", "PLAN_ID=1"))
        Assert.Equal(IO.File.ReadAllText(IO.Path.Combine(sFolder, "Plan1.xml")), IO.File.ReadAllText(sFolder & ".xml"))
    End Sub

    ' The plan XML the plan's row holds is written to a file as its text by DxBlobUtil_ado.RetrieveClob.
    <Fact>
    Public Sub ThePlansXmlBlobIsRetrievedAsText()
        Dim app As Application = TestPlan.OpenNewPlan(2, 1, 2)
        Dim plan As esriDistGenPlan.IPlanProperties = DirectCast(app.FindExtensionByName("Generic Districting Extension"), pelvaVan.IDxExtension).Plan
        Dim sFile As String = IO.Path.ChangeExtension(plan.PlanWorkspacePath, ".xml")
        Dim blob As New elneVo.DxBlobUtil_ado
        blob.ServerConnectString = New elneVo.PlanWorkspace().GetADOWSString(plan.PlanWorkspacePath)
        blob.BlobTable = "DX_PLAN_DATA" : blob.BlobField = "PLAN_XML"

        Assert.True(blob.RetrieveClob(sFile, "PLAN_ID=1"))
        Assert.Equal(IO.File.ReadAllText(IO.Path.Combine(IO.Path.ChangeExtension(plan.PlanWorkspacePath, Nothing) & "_dxm", "Plan1.xml")), IO.File.ReadAllText(sFile))
    End Sub

    ' The statistics-variables catalogue XML (DxData.GetStatVarsXml) is written from the open plan's store, one var per DX_VARS row,
    ' into LOG_HOME as aidist.ini ships it (Logs, beside the assemblies, where the host is started).
    <Fact>
    Public Sub StatisticsVariablesCatalogueIsWrittenFromThePersonalStore()
        TestPlan.OpenNewPlan(2, 1, 2)
        Dim sStart As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = IO.Path.GetDirectoryName(GetType(elneVo.DxData).Assembly.Location)
        Try
            Dim sXml As String = New elneVo.DxData().GetStatVarsXml(1)
            Dim vars = Xml.Linq.XElement.Parse(sXml).Elements("var")
            Assert.Equal({"POP", "POP_DEV", "SHAPE_Length", "SHAPE_Area"}, vars.Select(Function(v) v.@name))
            Assert.Equal(Xml.Linq.XElement.Parse(sXml).ToString(), Xml.Linq.XElement.Load(IO.Path.Combine("Logs", "xmlstats.xml")).ToString())
        Finally
            Environment.CurrentDirectory = sStart
        End Try
    End Sub
End Class
