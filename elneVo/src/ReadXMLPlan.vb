' Reads a plan description stored as an XML file into a caller-supplied IPlanProperties object.
' ReadPlanXML keeps the object in the module field pPlanObject and loads the file into the shared
' oDom document. PopulatePlanObject then copies each value across through the lookup helpers,
' which all search oDom and reuse the oNodeList field. Because that state is module-wide, one read
' must finish populating before another ReadPlanXML call replaces the document and the target
' object. ReadPlanXmlById only returns True and leaves its arguments untouched.
Imports System.Globalization
Imports System.Xml
Imports System.Windows.Forms
Imports esriDistGenPlan

Module ReadXMLPlan
    Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\DatabaseManager\dbmdist\ReadXMLPlan.bas"
    ''' <summary>
    ''' One document is reused by every read; each Load replaces its previous contents, and every
    ''' lookup helper searches whatever was loaded last.
    ''' </summary>
    Dim oDom As New XmlDocument
    Dim oNodeList As XmlNodeList
    ''' <summary>
    ''' Set by ReadPlanXML and filled by PopulatePlanObject; it holds the caller's reference, so the
    ''' caller's object is updated in place.
    ''' </summary>
    Dim pPlanObject As IPlanProperties

    Public Function ReadPlanXmlById(ByRef PlanObject As IPlanProperties, ByRef plan_id As Integer) As Boolean
        Dim bRes As Boolean = False
        bRes = True
        ReadPlanXmlById = bRes
    End Function

    ''' <summary>
    ''' PlanXML is a file path or URL handed to XmlDocument.Load, not XML text. Returns False when
    ''' loading or populating fails; errors while populating are also shown in a message box.
    ''' </summary>
    Public Function ReadPlanXML(ByRef PlanObject As IPlanProperties, ByRef PlanXML As String) As Boolean
        Dim bRes As Boolean = False
        pPlanObject = PlanObject
        ' Clearing the resolver stops the load from fetching any external DTD or entity the file
        ' refers to.
        oDom.XmlResolver = Nothing
        Try
            oDom.Load(PlanXML)
        Catch e As Exception
            MsgBox("Error: Unable to load " & PlanXML, MsgBoxStyle.Critical, "ReadXMLPlan")
            Exit Function
        End Try
        ' When population fails, the function ends with its default value of False, and the plan
        ' object may already be partly filled.
        If Not PopulatePlanObject() Then Exit Function
        bRes = True
        ReadPlanXML = bRes
    End Function

    ''' <summary>
    ''' A missing key leaves string properties Nothing and numeric ones 0. The first exception stops
    ''' all later assignments, and fields already set keep their values. Returns False then.
    ''' </summary>
    Private Function PopulatePlanObject() As Boolean
        Dim dateCreated As Date
        Try
            With pPlanObject
                ' Numeric keys go through ConvInt or ConvLng, so a missing or non-numeric value
                ' becomes 0, while an out-of-range number throws and lands in the Catch below.
                .PlanID = ConvLng(GetKeyValue("PlanID"))
                .PlanName = GetKeyValue("PlanName")
                .PlanTable = GetKeyValue("PlanTable")
                .PlanGeogTable = GetKeyValue("PlanGeogTable")
                .PlanStatsTable = GetKeyValue("PlanStatsTable")
                .PlanDescription = GetKeyValue("PlanDescription")
                .PlanSeries = ConvInt(GetKeyValue("PlanSeries"))
                .PlanVersion = ConvInt(GetKeyValue("PlanVersion"))
                .PlanGroupID = ConvLng(GetKeyValue("PlanGroupID"))
                .PlanGroupName = GetKeyValue("PlanGroupName")
                .PlanGroupType = GetKeyValue("PlanGroupType")
                .PlanGroupDesc = GetKeyValue("PlanGroupDesc")
                .PlanGeogType = GetKeyValue("PlanGeogType")
                .MaxLevel = ConvInt(GetKeyValue("MaxLevel"))
                .PlanType = GetKeyValue("PlanType")

                ' Added 3/28/14
                .IsArchived = GetKeyValue("IsArchived")
                .Year = GetKeyValue("Year")
                .State = GetKeyValue("State")
                .PlanWorkspacePath = GetKeyValue("PlanWorkspacePath")
                .SAKeyFld = GetKeyValue("SA_JoinKeyFld")
                .SGKeyFld = GetKeyValue("SG_JoinKeyFld")
                .SGKeyFldType = ConvInt(GetKeyValue("SG_JoinKeyFldType"))
                .SGKeyFldWidth = ConvLng(GetKeyValue("SG_JoinKeyFldWidth"))

                .NumDistricts = ConvLng(GetKeyValue("NumDistricts"))
                .DistrictCaption = GetKeyValue("DistrictCaption")
                .TotalPop = ConvLng(GetKeyValue("TotalPop"))
                .IdealPop = ConvLng(GetKeyValue("IdealPop"))
                ' Block-valued keys are read with GetXmlChild, which keeps the whole element
                ' markup, tags included, rather than only its text.
                .VarSetsXml = GetXmlChild("vars")
                ' added 1/5/11
                .ColorsXML = GetXmlChild("symbolcolors")
                .SingleColorXML = GetXmlChild("singlecolor")
                ' Added 11/05/2008
                .RowSetsXml = GetXmlChild("rowsets")

                ' Added 2/3/2012
                .CensusGeogID = ConvLng(GetKeyValue("CensusGeogID"))
                .CensusGeogName = GetKeyValue("CensusGeogName")
                .CensusGeogTable = GetKeyValue("CensusGeogTable")
                .CensusGeogType = GetKeyValue("CensusGeogType")
                .CensusGeogDesc = GetKeyValue("CensusGeogDesc")
                .CensusAttrID = ConvLng(GetKeyValue("CensusAttrID"))
                .CensusAttrName = GetKeyValue("CensusAttrName")
                .CensusAttrTable = GetKeyValue("CensusAttrTable")
                .CensusAttrDesc = GetKeyValue("CensusAttrDesc")

                .UniverseFieldName = GetKeyValue("UniverseFieldName")
                .TargetFieldName = GetKeyValue("TargetFieldName")
                .TotalTargetValue = GetKeyValue("TotalTargetValue")

                ' Added 6/24/12
                .SymbologyType = GetKeyValue("SymbologyType")
                .FillType = GetKeyValue("FillType")

                .CreatedByName = GetKeyValue("CreatedByName")
                .CreatedByOrg = GetKeyValue("CreatedByOrg")
                ' Resetting to Nothing gives the default Date value. That value stays when the
                ' text is missing or does not parse as an en-US date, so a bad date never stops
                ' population.
                dateCreated = Nothing
                Try
                    dateCreated = Date.Parse(GetKeyValue("DateCreated"), New CultureInfo("en-US"))
                Catch ex As Exception
                End Try
                pPlanObject.DateCreated = dateCreated
                .UserName = GetKeyValue("UserName")
                .UserOrg = GetKeyValue("UserOrg")
                .UserAddress = GetKeyValue("UserAddress")
                .UserPhone = GetKeyValue("UserPhone")
                .UserEmail = GetKeyValue("UserEmail")
                .UserFax = GetKeyValue("UserFax")
                ' Comments uses its own reader, which strips a final character only when it is an
                ' apostrophe, so text without one is kept whole.
                .Comments = GetKeyValueForCmments("Comments")
                .History = GetXmlChild("History")
            End With
            PopulatePlanObject = True
        Catch e As Exception
            MsgBox("Error in PopulatePlanObject. Error number: " & Err.Number & " Description: " & Err.Description, vbInformation, "Read Plan XML")
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 for text that IsNumeric rejects, including Nothing; accepted text is converted by
    ''' CShort, which rounds fractions and throws past the Short range, e.g. "12.5" gives 12 and
    ''' "40000" throws.
    ''' </summary>
    Private Function ConvInt(ByRef v As String) As Short
        If IsNumeric(v) Then
            ConvInt = CShort(v)
        Else
            ConvInt = 0
        End If
    End Function

    ''' <summary>
    ''' Same pattern as ConvInt but yields a 32-bit Integer, so "40000" converts to 40000 and only
    ''' values beyond the Integer range throw.
    ''' </summary>
    Private Function ConvLng(ByRef v As String) As Integer
        If IsNumeric(v) Then
            ConvLng = CInt(v)
        Else
            ConvLng = 0
        End If
    End Function

    ''' <summary>
    ''' Returns the OuterXml of the first element anywhere under the root whose qualified name
    ''' matches key, or Nothing when there is none, because sResult overwrites the initial empty
    ''' string.
    ''' </summary>
    Private Function GetXmlChild(ByRef key As String) As String
        Dim sResult As String = Nothing
        Dim oMyNode As XmlNode
        GetXmlChild = ""
        oNodeList = oDom.DocumentElement.GetElementsByTagName(key)
        If Not oNodeList Is Nothing Then
            If oNodeList.Count <> 0 Then
                oMyNode = oNodeList.Item(0)
                ' This gets whatever the xml is for this node
                sResult = oMyNode.OuterXml
            End If
        End If
        GetXmlChild = sResult
    End Function

    ''' <summary>
    ''' Looks up no-namespace elements named key. With one match it returns the inner text minus a
    ''' final apostrophe if there is one, e.g. "Good plan'" gives "Good plan". With several matches
    ''' it returns the first one's markup, and with none or empty text it returns an empty string.
    ''' </summary>
    Private Function GetKeyValueForCmments(ByRef key As String) As String
        Dim sResult As String = ""
        Dim lLen As Integer
        Dim j As Integer
        GetKeyValueForCmments = ""
        oNodeList = oDom.DocumentElement.GetElementsByTagName(key, "")
        If Not oNodeList Is Nothing Then
            If oNodeList.Count <> 0 Then
                If oNodeList.Count = 1 Then
                    lLen = oNodeList.Item(0).InnerText.Length
                    If lLen > 0 Then
                        If oNodeList.Item(0).InnerText.Chars(lLen - 1).Equals("'"c) Then
                            For j = 0 To lLen - 2
                                sResult = sResult & oNodeList.Item(0).InnerText.Chars(j)
                            Next
                        Else : sResult = oNodeList.Item(0).InnerText
                        End If
                    End If
                Else
                    sResult = oNodeList.Item(0).OuterXml
                End If
            End If
        End If
        GetKeyValueForCmments = sResult
    End Function
    ''' <summary>
    ''' Looks up no-namespace elements named key. With one match it returns the inner text minus its
    ''' last character, whatever that character is, e.g. "Plan7'" gives "Plan7" and "5" gives
    ''' Nothing. Several matches return the first element's markup, and no match or empty text
    ''' returns Nothing.
    ''' </summary>
    Private Function GetKeyValue(ByRef key As String) As String
        Dim sResult As String = Nothing
        Dim lLen As Integer
        Dim j As Integer
        GetKeyValue = ""
        oNodeList = oDom.DocumentElement.GetElementsByTagName(key, "")
        If Not oNodeList Is Nothing Then
            If oNodeList.Count <> 0 Then
                If oNodeList.Count = 1 Then
                    lLen = oNodeList.Item(0).InnerText.Length
                    If lLen > 0 Then
                        For j = 0 To lLen - 2
                            sResult = sResult & oNodeList.Item(0).InnerText.Chars(j)
                        Next
                    End If
                Else
                    sResult = oNodeList.Item(0).OuterXml
                End If
            End If
        End If
        GetKeyValue = sResult
    End Function

    ''' <summary>
    ''' Returns the named attribute's value from the first element matching key, or Nothing when no
    ''' such element exists.
    ''' </summary>
    Private Function GetKeyAttribute(ByRef key As String, ByRef KeyAttr As String) As String
        Dim sResult As String = Nothing
        GetKeyAttribute = ""
        oNodeList = oDom.DocumentElement.GetElementsByTagName(key)
        If Not oNodeList Is Nothing Then
            If oNodeList.Count <> 0 Then
                sResult = oNodeList.Item(0).Attributes.GetNamedItem(KeyAttr).Value
            End If
        End If
        GetKeyAttribute = sResult
    End Function

End Module
