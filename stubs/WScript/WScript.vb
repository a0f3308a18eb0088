' Stand-in for Windows Script Host's WScript.Shell, reached by CreateObject("WScript.Shell"). There is
' no COM here: a shortcut's Save writes a small text file at the shortcut's path holding its settings.
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell")>
Public Class WshShell
    Public Function CreateShortcut(ByVal path As String) As WshShortcut
        Return New WshShortcut With {.FullName = path}
    End Function
End Class

Public Class WshShortcut
    Public Property FullName As String
    Public Property TargetPath As String
    Public Property WorkingDirectory As String
    Public Property WindowStyle As Integer
    Public Property IconLocation As String

    Public Sub Save()
        IO.File.WriteAllLines(FullName, {"TargetPath=" & TargetPath, "WorkingDirectory=" & WorkingDirectory,
            "WindowStyle=" & WindowStyle, "IconLocation=" & IconLocation})
    End Sub
End Class
