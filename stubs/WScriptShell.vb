' Stand-in for the WScript.Shell COM object, of which this program uses CreateShortcut. There is no
' COM here: CreateObject("WScript.Shell") makes this class, and a shortcut file holds two lines,
' its target and its arguments.
Imports System.Runtime.InteropServices

Namespace WScript
    <ProgId("WScript.Shell")>
    Public Class Shell
        Public Function CreateShortcut(ByVal path As String) As Shortcut
            Return New Shortcut(path)
        End Function
    End Class

    Public Class Shortcut
        Private ReadOnly fullName As String
        Public Property TargetPath As String = ""
        Public Property Arguments As String = ""

        ''' <summary>Reads the shortcut at path where one is there already.</summary>
        Public Sub New(ByVal path As String)
            fullName = path
            If Not File.Exists(path) Then Return
            Dim lines() As String = File.ReadAllLines(path)
            If lines.Length > 0 Then TargetPath = lines(0)
            If lines.Length > 1 Then Arguments = lines(1)
        End Sub

        Public Sub Save()
            File.WriteAllLines(fullName, {TargetPath, Arguments})
        End Sub
    End Class
End Namespace
