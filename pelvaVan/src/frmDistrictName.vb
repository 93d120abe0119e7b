''' <summary>
''' A modal rename dialog for one district. Before showing it, the caller sets DistrictName, CurrRow
''' and ColDistNames. On load, the current name appears selected in the text box. Pressing Enter
''' accepts a name only if it is non-empty and no other row already uses it, ignoring case; the form
''' then stores the name, sets ChangeName to True and hides. Escape hides the form with ChangeName
''' False, so the caller reads both properties after the form closes.
''' </summary>
Friend Class frmDistrictName
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only when Enter accepts a name; the caller reads it through ChangeName.
    ''' </summary>
    Private m_bOk As Boolean
    Private m_sDistrictName As String
    Private m_colDistNames As Collections.ArrayList
    ''' <summary>
    ''' Index in m_colDistNames of the district being renamed, so that keeping its own name does not
    ''' count as a duplicate.
    ''' </summary>
    Private m_nCurrRow As Integer

    Public WriteOnly Property CurrRow() As Integer
        Set(ByVal Value As Integer)
            m_nCurrRow = Value
        End Set
    End Property

    Public WriteOnly Property ColDistNames() As Collections.ArrayList
        Set(ByVal Value As Collections.ArrayList)
            m_colDistNames = Value
        End Set
    End Property

    Public Property DistrictName() As String
        Get
            DistrictName = m_sDistrictName
        End Get
        Set(ByVal Value As String)
            m_sDistrictName = Value
        End Set
    End Property

    Public ReadOnly Property ChangeName() As Boolean
        Get
            ChangeName = m_bOk
        End Get
    End Property

    Private Sub Form_Initialize_Renamed()
        ' Starts each use as not accepted, so closing without Enter reports no change.
        m_bOk = False
    End Sub

    Private Sub frmDistrictName_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        txtNewName.Text = m_sDistrictName
        ' Selecting the whole name lets the user's first keystroke replace it.
        txtNewName.SelectionStart = 0
        txtNewName.SelectionLength = Len(txtNewName.Text)
    End Sub

    Private Sub txtNewName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtNewName.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pDxExtension As IDxExtension
        Dim pPlan As IPlan
        Dim pDxDistricts As IDxDistricts

        Dim i As Integer
        Dim m_bDuplicateName As Boolean

        ' The running ArcGIS application is fetched through the AppRef COM object, and the plan
        ' and its districts are looked up from it on every key press.
        Dim appRefObject As System.Object = CreateObject("esriFramework.AppRef")
        pApp = appRefObject

        pDxExtension = UtilityFunctions.GetPlanProperties(pApp)
        pPlan = pDxExtension.Plan
        pDxDistricts = pPlan.Districts

        If KeyAscii = System.Windows.Forms.Keys.Enter Then 'Enter key
            If Len(txtNewName.Text) = 0 Then
                MsgBox("Invalid district name.", MsgBoxStyle.Information, "Change District Name")
            Else

                ' With names {"North","South"} and CurrRow 0, typing "south" matches index 1,
                ' which is a duplicate, while "NORTH" matches only index 0, its own row, and is
                ' accepted. ColDistNames must be set before any key press.
                For i = 0 To m_colDistNames.Count - 1
                    If UCase(m_colDistNames.Item(i)) = UCase(txtNewName.Text) Then
                        If Not i = m_nCurrRow Then
                            m_bDuplicateName = True
                            Exit For
                        End If
                    End If
                Next i
                If m_bDuplicateName Then
                    MsgBox(txtNewName.Text & " has been used for another district name. Enter a different " & "name.", MsgBoxStyle.Information, "Change District Name")
                Else
                    m_sDistrictName = txtNewName.Text
                    m_bOk = True
                    Me.Hide()
                End If

            End If
        ElseIf KeyAscii = System.Windows.Forms.Keys.Escape Then
            m_bOk = False
            Me.Hide()
        End If


        ' Releases the COM references on every key press, whether or not the dialog closed.
        pApp = Nothing
        pDxExtension = Nothing
        pPlan = Nothing
        pDxDistricts = Nothing


        ' KeyAscii is not changed in this handler, so the key passes through to the text box;
        ' Handled is set only for a zero character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
End Class
