' Builds a Windows Forms cursor from an icon. The icon is painted onto a 140 by 27 bitmap, and
' that bitmap's icon handle is split into mask and color bitmaps. A cursor with its hot spot at
' pixel (3, 3) is then rebuilt from those parts.
Imports System.Runtime.InteropServices

Public Class SelectToolsCursor

    Public Declare Function CreateIconIndirect Lib "user32" (ByRef icon As IconInfo) As IntPtr
    Public Declare Function GetIconInfo Lib "user32" (ByVal hIcon As IntPtr, ByRef pIconInfo As IconInfo) As Boolean
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Boolean
    <StructLayout(LayoutKind.Sequential)> Public Structure IconInfo
        Public fIcon As Boolean
        Public xHotspot As Integer
        Public yHotspot As Integer
        Public hbmMask As IntPtr
        Public hbmColor As IntPtr
    End Structure


    Public Shared Function CreateCursor(ByVal cursorIcon As Icon) As Cursor

        Dim iconBitmap As Bitmap = New Bitmap(140, 27)
        Dim newIcon As IconInfo
        Dim cursorPtr As IntPtr
        Dim bitMapPtr As IntPtr

        Dim g As Graphics = Graphics.FromImage(iconBitmap)
        g.DrawIcon(cursorIcon, 0, 0)
        g.Dispose()


        bitMapPtr = iconBitmap.GetHicon()

        newIcon = New IconInfo()
        GetIconInfo(bitMapPtr, newIcon)
        newIcon.xHotspot = 3
        newIcon.yHotspot = 3
        ' fIcon False makes CreateIconIndirect build a cursor, which honors the hot spot. The
        ' temporary icon and the two bitmaps that GetIconInfo handed back are freed afterwards,
        ' because the system copies the bitmaps into the new cursor.
        newIcon.fIcon = False

        cursorPtr = CreateIconIndirect(newIcon)
        DestroyIcon(bitMapPtr)
        DeleteObject(newIcon.hbmMask)
        DeleteObject(newIcon.hbmColor)
        iconBitmap.Dispose()

        Return New Cursor(cursorPtr)

    End Function

End Class
