' Holds an ordered list of field definitions (name, type and length) in three parallel lists that
' share one position per entry, and reads them through a single cursor. Callers Add entries, call
' reset, then read FldName, FldType and FldLength and call nextItem to move on, checking Count for
' the end.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("FieldDefs_NET.FieldDefs")> _
Public Class FieldDefs

    ''' <summary>
    ''' Zero-based cursor shared by all three read properties; a read works only while it is below
    ''' m_nCounter.
    ''' </summary>
    Private m_Idx As Integer
    Private m_colFldNames As System.Collections.ArrayList
    Private m_colFldTypes As System.Collections.ArrayList
    Private m_colFldLength As System.Collections.ArrayList
    ''' <summary>
    ''' Rises by one per Add, so it always equals the length of each list.
    ''' </summary>
    Private m_nCounter As Integer

    Public Sub reset()
        m_Idx = 0
    End Sub
    ''' <summary>
    ''' Advances the cursor one step; reads past the last entry are caught by the properties' own
    ''' range check.
    ''' </summary>
    Public Sub nextItem()
        If (m_Idx > m_nCounter) Then
            MsgBox("Index out of range. ")
            Exit Sub
        End If

        m_Idx = m_Idx + 1

    End Sub
    ''' <summary>
    ''' Duplicate names are accepted, and entries keep insertion order.
    ''' </summary>
    Public Sub Add(ByVal sFldName As String, ByVal sFldType As String, ByVal nFldLength As Integer)

        m_nCounter = m_nCounter + 1
        m_colFldNames.Add(sFldName)
        m_colFldTypes.Add(sFldType)
        m_colFldLength.Add(nFldLength)

    End Sub
    Private Sub Class_Initialize_Renamed()
        m_Idx = 0
        m_nCounter = 0
        m_colFldNames = New System.Collections.ArrayList
        m_colFldTypes = New System.Collections.ArrayList
        m_colFldLength = New System.Collections.ArrayList
    End Sub
    ''' <summary>
    ''' Setup runs through Class_Initialize_Renamed so the lists exist before any Add uses them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Public ReadOnly Property FldName() As String
        Get

            ' With 2 entries, indexes 0 and 1 read normally; at 2 a message box appears and the
            ' property returns Nothing instead of raising.
            If (m_Idx >= m_nCounter) Then
                MsgBox("Index out of range. ")
                Exit Property
            End If

            FldName = m_colFldNames.Item(m_Idx)

        End Get
    End Property
    Public ReadOnly Property FldType() As String
        Get

            If (m_Idx >= m_nCounter) Then
                MsgBox("Index out of range. ")
                Exit Property
            End If
            FldType = m_colFldTypes.Item(m_Idx)
        End Get
    End Property
    Public ReadOnly Property FldLength() As String
        Get

            If (m_Idx >= m_nCounter) Then
                MsgBox("Index out of range. ")
                Exit Property
            End If
            ' Under Option Strict Off the stored Integer converts implicitly to String, so 12
            ' reads as "12".
            FldLength = m_colFldLength.Item(m_Idx)
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Count = m_nCounter
        End Get
    End Property
    Private Sub Class_Terminate_Renamed()
        m_colFldNames = Nothing
        m_colFldTypes = Nothing
        m_colFldLength = Nothing
    End Sub

End Class
