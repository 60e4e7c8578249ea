' Entry point: stores the single command-line argument minus its first character, shows frmMain,
' then runs a message loop tied to no form.
Option Strict Off
Imports System.Windows.Forms

Module SubMain
    Public Arg As String = ""
    <STAThread()> _
    Public Sub Main(ByVal comArg() As String)
        Application.EnableVisualStyles()
        If comArg.Length = 1 AndAlso comArg(0) <> "" Then
            ' For example, "/s" becomes "s".
            Arg = comArg(0).Remove(0, 1)
        End If
        Dim mainForm As New frmMain
        mainForm.Show()
        Application.Run()
    End Sub

End Module
