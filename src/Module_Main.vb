' Holds app-wide settings and startup flags, and serves as the entry point: Main reads at most one
' command-line argument, sets these shared flags, then starts frmMain either normally or hidden
' from the taskbar.
Imports W10MPCL

Module Module_Main
    Public appTitle As String = My.Application.Info.Title
    Public configKeyName As String = SoftwareInfo.SubProgramRegistryConfigKey
    Public regKnownStartupItem As String =
        configKeyName & ""

    Public blnEditMode As Boolean = False

    Public strStartArg As String = ""
    Public blnStartDeleteInvalidItems As Boolean

    Public Enum EnumStartupType
        Registry
        Folder
    End Enum

    <STAThread()>
    Public Sub Main(ByVal comArg() As String)
        ' Exactly one argument is examined; none or several leave both flags at defaults.
        If comArg.Length = 1 Then
            If comArg(0) = PublicEnum.EnumBootArg.DeleteItems.ToString Then
                blnStartDeleteInvalidItems = True
            Else
                ' Drops the argument's first character, so "/x" becomes "x"; an empty argument
                ' makes Remove throw.
                strStartArg = comArg(0).Remove(0, 1)
            End If
        End If
        ' The delete-items mode launches frmMain without a taskbar entry.
        If blnStartDeleteInvalidItems = False Then
            FormSetting.SubMainStart(Of frmMain)()
        Else
            FormSetting.SubMainStartNotShowOnTaskbar(Of frmMain)()
        End If
    End Sub
End Module
