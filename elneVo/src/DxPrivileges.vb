' Caches the current user's privileges at construction. InitPrivsDict loads every privilege id
' from lov_user_privs as False, then sets True each id granted to the user's group. HasPrivilege
' answers from that cache, so grants changed later are seen only by a new instance. An unknown key
' shows the valid keys and returns False.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

<System.Runtime.InteropServices.ProgId("DxPrivileges_NET.DxPrivileges")> Public Class DxPrivileges

    Private dt As DataTable
    ''' <summary>
    ''' Uses the default comparer, so keys are matched case-sensitively.
    ''' </summary>
    Private m_PrivsDict As Dictionary(Of String, Boolean)
    Private m_Username As String

    Public Function HasPrivilege(ByRef PrivilegeKey As String) As Boolean

        If m_PrivsDict.ContainsKey(PrivilegeKey) Then
            Return m_PrivsDict(PrivilegeKey)
        Else
            MsgBox("Invalid privilege key: (" & PrivilegeKey & ")" & vbCrLf & _
                "Valid keys are: " & vbCrLf & GetKeyTextList(), MsgBoxStyle.Exclamation, _
                "esriDistDBM - DxPrivileges")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Joins the keys one per line, each followed by a line break, in dictionary enumeration order.
    ''' </summary>
    Private Function GetKeyTextList() As String

        Dim i As Int16
        Dim key_list As String = Nothing
        Dim pcol As Object
        pcol = New List(Of String)(m_PrivsDict.Keys)
        For i = 0 To m_PrivsDict.Count - 1
            key_list = key_list & pcol(i) & vbCrLf
        Next i
        Return key_list

    End Function

    ''' <summary>
    ''' Add throws if lov_user_privs returns a duplicate priv_id. A granted id missing from that
    ''' list is added by the Item setter. Quotes in the username are doubled. If no rows are
    ''' granted, a warning is shown and every privilege stays False.
    ''' </summary>
    Private Sub InitPrivsDict()
        Dim i As Integer
        Dim sql_all As String
        Dim sql_user As String
        Dim key As String
        Dim val As Boolean
        Dim j As Integer

        m_PrivsDict = New Dictionary(Of String, Boolean)

        g_conDxAdmin.Connect()

        sql_all = "select priv_id from lov_user_privs"
        dt = g_conDxAdmin.ExecuteSql(sql_all)
        For i = 0 To dt.Rows.Count - 1
            m_PrivsDict.Add(dt.Rows(i).Item(0), False)
        Next i
        dt = Nothing
        sql_user = "select priv_id from group_privs_xref where group_id = (select "
        sql_user = sql_user & "group_id from users where username = '" & Replace(m_Username, "'", "''") & "')"
        dt = g_conDxAdmin.ExecuteSql(sql_user)
        If dt.Rows.Count Then
            For j = 0 To dt.Rows.Count - 1
                key = dt.Rows(j).Item(0)
                val = True
                m_PrivsDict.Item(key) = val
            Next j
        Else
            MsgBox("Warning: No privileges found for username " & m_Username & " - See administrator", _
                MsgBoxStyle.Exclamation, "esriDistDBM - DxPrivileges")
        End If
        dt = Nothing
        g_conDxAdmin.Disconnect()

    End Sub

    Private Sub Class_Initialize_Renamed()
        m_Username = GetNTUserID()
        InitPrivsDict()
    End Sub

    Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        Me.dt = Nothing
    End Sub

End Class
