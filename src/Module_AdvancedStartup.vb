' Lists autostart-related registry entries as rows of an AdvTree, covering Winlogon, shell hooks,
' Active Setup components, AppInit_DLLs, BootExecute and others. It also disables or re-enables
' them by moving them into or out of a holding subkey named by disabledKeyName. Each Get* method
' reads both the live key and its holding subkey and builds a Node with ten cells: hive, key,
' value name, value, expected default, image path, description, company, status and signer. It
' then hands the Node to WriteAdvTree, which sets the checkbox, icon and style. Status comes from
' GetCurrentStatus comparing the value with a known default, and SetNodeElementStyle reads that
' status back by cell index. All of this shares the localized label fields, so the constructor
' runs MultiLanguage before any Get* method compares against them.
Imports System.Text.RegularExpressions
Imports DevComponents.AdvTree
Imports Microsoft.Win32
Imports W10MPCL

Module Module_AdvancedStartup
    Public Class AdvancedStartup
        'Constructor 
        Public Sub New(ByVal AdvTreeName As AdvTree)
            ' Field initializers have already set the English labels when this runs, so every
            ' later status comparison sees the final, possibly translated, text.
            MultiLanguage()
        End Sub

        ''' <summary>
        ''' Name of the holding subkey: a disabled value lives under &lt;key&gt;\WINAPP_DISABLED_KEY
        ''' and a disabled key under &lt;parent&gt;\WINAPP_DISABLED_KEY\&lt;key&gt;. Every path test
        ''' uses String.Contains on this name, which is case-sensitive.
        ''' </summary>
        Private disabledKeyName As String = "WINAPP_DISABLED_KEY"

#Region "MultiLanguage"
        ''' <summary>
        ''' The unknown, disabled and not-default labels are wrapped in angle brackets.
        ''' SetNodeElementStyle compares only against strNormal, so any other status, including
        ''' these, draws a checked row as critical.
        ''' </summary>
        Private strUnknown As String = "<" & W10MPCL.MultiLanguage.C110_UNKNOWN + ">"
        Private strDisabled As String = "<" & W10MPCL.MultiLanguage.C5_DISABLED + ">"
        Private strNotDefault As String = "<" & W10MPCL.MultiLanguage.C21_VALUE_NOT_EQUAL_TO_DEFAULT_VALUE + ">"
        Private strNormal As String = W10MPCL.MultiLanguage.C275_NORMAL
        Private strMicrosoftWindows As String = W10MPCL.MultiLanguage.C43_Microsoft_Windows
        Private Sub MultiLanguage()
            ' English keeps the initialized labels; for any other language each field is passed
            ' with a numeric text id to StringUpdateLangText.
            If W10MPCL.MultiLanguage.CurrentLanguage = W10MPCL.MultiLanguage.LanguageType.English.ToString Then Return

            W10MPCL.MultiLanguage.StringUpdateLangText(strUnknown, 439)
            W10MPCL.MultiLanguage.StringUpdateLangText(strDisabled, 484)
            W10MPCL.MultiLanguage.StringUpdateLangText(strNotDefault, 1439)
            W10MPCL.MultiLanguage.StringUpdateLangText(strNormal, 945)
            W10MPCL.MultiLanguage.StringUpdateLangText(strMicrosoftWindows, 1436)
        End Sub
#End Region

#Region "Winlogon"
        '** Winlogon
        Public Sub GetWinLogon(rootNode As Node)
            ' Each value is read from the live Winlogon key and again from its holding subkey, so
            ' a disabled Shell still shows, unchecked. Defaults compare without case: Shell
            ' "Explorer.EXE" is normal, but "explorer.exe,other.exe" is not default.
            Dim subKeyName As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"

            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName, "Shell",
                                 "explorer.exe")
            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName & "\" & disabledKeyName, "Shell",
                                 "explorer.exe")
            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName, "Userinit",
                             Environment.SystemDirectory & "\userinit.exe,")
            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName & "\" & disabledKeyName, "Userinit",
                                 Environment.SystemDirectory & "\userinit.exe,")
            ' An empty default means TaskMan is normal only when the value exists and is empty.
            ' When the name is absent, no row is added at all.
            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName, "TaskMan",
                                 "")
            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName & "\" & disabledKeyName, "TaskMan",
                                 "")

        End Sub
#End Region

#Region "ShellServiceObjectDelayLoad"
        '** ShellServiceObjectDelayLoad
        Public Sub GetShellServiceObjectDelayLoad(rootNode As Node)
            ' One Try covers both passes, so an error while reading the live key also skips the
            ' disabled pass. Errors on a single value stay inside GetValueNameItem.
            Try
                Dim subKeyName As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\ShellServiceObjectDelayLoad"
                Dim MainKey As RegistryKey = Registry.LocalMachine.OpenSubKey(subKeyName)

                If MainKey IsNot Nothing Then
                    Dim values() As String
                    ' GetValueNames includes an empty name when the key's own default value is
                    ' set, and the default lookup maps that name to an empty expected value.
                    values = MainKey.GetValueNames()
                    For Each ValueName As String In values
                        GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName, ValueName,
                                         GetShellServiceObjectDelayLoadDefaultValue(ValueName))
                    Next
                End If

                '******************* disabled Area
                MainKey = Registry.LocalMachine.OpenSubKey(subKeyName & "\" & disabledKeyName)
                If MainKey IsNot Nothing Then
                    Dim values() As String
                    values = MainKey.GetValueNames()
                    For Each ValueName As String In values
                        GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName & "\" & disabledKeyName,
                                         ValueName, GetShellServiceObjectDelayLoadDefaultValue(ValueName))
                    Next
                End If

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Maps a value name, ignoring case, to its expected text. Unlisted names get strUnknown,
        ''' which GetCurrentStatus turns into an unknown status rather than not default.
        ''' </summary>
        Private Function GetShellServiceObjectDelayLoadDefaultValue(ByVal ValueName As String) As String


            Select Case ValueName.ToLower
                Case "webcheck"
                    GetShellServiceObjectDelayLoadDefaultValue = "Windows Webcheck service"
                Case "wpdshserviceobj"
                    GetShellServiceObjectDelayLoadDefaultValue = "Windows Portable Device"
                Case "webcheckmymms"
                    GetShellServiceObjectDelayLoadDefaultValue = "Windows Webcheck component releasing service"
                ' A blank value name, the key's own default value, gets an empty default.
                Case ""
                    GetShellServiceObjectDelayLoadDefaultValue = ""
                Case Else
                    GetShellServiceObjectDelayLoadDefaultValue = strUnknown
            End Select

        End Function
#End Region

#Region "HKEY_CURRENT_USER  -  Software\Microsoft\Windows NT\CurrentVersion\Windows\Shell"

        '** HKEY_CURRENT_USER  -  Software\Microsoft\Windows NT\CurrentVersion\Windows\Shell
        Public Sub GetShell(rootNode As Node)
            Try
                ' Every value under this HKCU key is expected to be empty, so any value with data
                ' reads as not default and a checked row is styled critical.
                Dim subKeyName As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows\Shell"
                Dim MainKey As RegistryKey = Registry.CurrentUser.OpenSubKey(subKeyName)

                If MainKey IsNot Nothing Then
                    Dim values() As String
                    values = MainKey.GetValueNames()
                    For Each ValueName As String In values
                        GetValueNameItem(rootNode, Registry.CurrentUser.ToString, subKeyName, ValueName,
                                         "")
                    Next
                End If

                '******************* disabled Area
                MainKey = Registry.CurrentUser.OpenSubKey(subKeyName & "\" & disabledKeyName)
                If MainKey IsNot Nothing Then
                    Dim values() As String
                    values = MainKey.GetValueNames()
                    For Each ValueName As String In values
                        GetValueNameItem(rootNode, Registry.CurrentUser.ToString,
                                         subKeyName & "\" & disabledKeyName, ValueName,
                                         "")
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub
#End Region

#Region "ShellExecuteHooks"
        '** ShellExecuteHooks
        Public Sub GetShellExecuteHooks(rootNode As Node)
            Try
                Dim subKeyName As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\ShellExecuteHooks"
                Dim MainKey As RegistryKey = Registry.LocalMachine.OpenSubKey(subKeyName)

                If MainKey IsNot Nothing Then
                    Dim values() As String
                    values = MainKey.GetValueNames()
                    For Each ValueName As String In values
                        ' True makes GetValueNameItem treat the value name as a class ID: the row
                        ' name comes from GetClassName and the image path from the name, not the
                        ' data. Passing strUnknown as the default makes every enabled row's status
                        ' unknown.
                        GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName, ValueName, strUnknown, True)
                    Next
                End If


                '******************* disabled Area
                MainKey = Registry.LocalMachine.OpenSubKey(subKeyName & "\" & disabledKeyName)
                If MainKey IsNot Nothing Then
                    Dim values() As String
                    values = MainKey.GetValueNames()
                    For Each ValueName As String In values
                        GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName & "\" & disabledKeyName,
                                         ValueName, strUnknown, True)
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub
#End Region

#Region "Installed Components"

        '** Installed Components
        Public Sub GetInstalledComponents(rootNode As Node)
            Dim subKey As RegistryKey
            Try
                ' Each subkey of Installed Components is one candidate row. The holding subkey is
                ' also among these children, but it yields a row only if it has its own StubPath
                ' and an IsInstalled of 1.
                Dim subKeyName As String = "SOFTWARE\Microsoft\Active Setup\Installed Components"
                Dim mainKey As RegistryKey = Registry.LocalMachine.OpenSubKey(subKeyName)
                If mainKey IsNot Nothing Then
                    Dim eachKeys() As String
                    eachKeys = mainKey.GetSubKeyNames()

                    For Each eachKey As String In eachKeys
                        GetEachInstalledComponents(rootNode, mainKey, subKeyName, eachKey)
                    Next
                End If
                '******************* disabled Area
                subKey = Registry.LocalMachine.OpenSubKey(subKeyName & "\" & disabledKeyName)
                If subKey IsNot Nothing Then
                    Dim values() As String
                    values = subKey.GetSubKeyNames()
                    For Each eachValueName As String In values
                        GetEachInstalledComponents(rootNode, subKey, subKeyName & "\" & disabledKeyName,
                                                   eachValueName)
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Adds one row for a component subkey, or nothing when it is filtered out. Any exception
        ''' while reading or building drops the row silently.
        ''' </summary>
        Public Sub GetEachInstalledComponents(rootNode As Node, ParentKey As RegistryKey, SubKeyName As String,
                                              EachKey As String)
            Dim tempCommand As String = ""

            Dim tempIsInstall As Byte
            Try
                Dim subCmd As RegistryKey = ParentKey.OpenSubKey(EachKey)
                If subCmd IsNot Nothing Then
                    ' RegistryKey.GetValue expands REG_EXPAND_SZ data by default, which is why
                    ' GetInstalledComponentsDefaultValue expands its defaults too before they are
                    ' compared.
                    tempCommand = CStr(subCmd.GetValue("StubPath", ""))
                End If
                ' Only components with a non-empty StubPath and IsInstalled exactly 1 are listed.
                ' An IsInstalled outside 0 to 255 makes CByte throw, and the catch drops the row.
                tempIsInstall = CByte(subCmd.GetValue("IsInstalled", 0))
                If tempCommand = "" OrElse tempIsInstall <> 1 Then Exit Sub
                Dim oneNode As New Node
                Dim tempName As New Cell
                Dim tempHive As New Cell
                Dim tempHKey As New Cell
                Dim tempValueName As New Cell

                Dim tempValue As New Cell
                Dim tempDefaultValue As New Cell
                Dim tempFileDesc As New Cell
                Dim tempCompany As New Cell
                Dim tempImagePath As New Cell
                Dim tempStatus As New Cell
                Dim tempVerified As New Cell

                ' The name falls back in order: the indirect resource string from the subkey's
                ' default value, then that raw default value, then the class name for the key name
                ' as a CLSID, then the key name itself.
                tempName.Text = GetResourceStringFromFile.GetResourceFromIndirectString(CStr(subCmd.GetValue("", "")))

                If tempName.Text = "" Then tempName.Text = CStr(subCmd.GetValue("", ""))
                If tempName.Text = "" Then tempName.Text = GetClassInfoFromClassID.GetClassName(EachKey)
                If tempName.Text = "" Then tempName.Text = EachKey

                ' The hive is always HKLM here. The key cell holds the full path including
                ' EachKey, and for disabled components it includes the holding name, which the
                ' Contains test below relies on.
                tempHive.Text = Registry.LocalMachine.ToString
                tempHKey.Text = SubKeyName & "\" & EachKey

                tempValueName.Text = "StubPath"
                tempValue.Text = tempCommand
                tempDefaultValue.Text = GetInstalledComponentsDefaultValue(EachKey)

                tempImagePath.Text = ParseFilePath.GetFileImagePathFromCommandLine(tempValue.Text)
                tempFileDesc.Text = GetFileDescription(tempImagePath.Text)
                tempCompany.Text = GetFileCompany(tempImagePath.Text)
                Dim disabled As Boolean = False

                If tempHKey.Text.Contains(disabledKeyName) Then
                    disabled = True
                    tempStatus.Text = strDisabled
                Else
                    tempStatus.Text = GetCurrentStatus(tempValue.Text, tempDefaultValue.Text)
                End If


                ' An empty signer shows as unknown, any signer containing microsoft in any case
                ' shows as strMicrosoftWindows, and any other signer shows as returned.
                Dim Verified As String = FileDirectoryInfo.GetSigner(tempImagePath.Text)

                If Verified = "" Then
                    tempVerified.Text = strUnknown
                ElseIf Verified.ToLower.Contains("microsoft") Then
                    tempVerified.Text = strMicrosoftWindows
                Else
                    tempVerified.Text = Verified
                End If


                oneNode.Text = tempName.Text
                With oneNode
                    .Cells.Add(tempHive)
                    .Cells.Add(tempHKey)
                    .Cells.Add(tempValueName)
                    .Cells.Add(tempValue)
                    .Cells.Add(tempDefaultValue)
                    .Cells.Add(tempImagePath)
                    .Cells.Add(tempFileDesc)
                    .Cells.Add(tempCompany)
                    .Cells.Add(tempStatus)
                    .Cells.Add(tempVerified)
                End With
                ' Component rows get an empty tag, unlike the "32" used by the other rows. The
                ' checkbox is cleared for disabled ones.
                WriteAdvTree(rootNode, oneNode, Not disabled, "")
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Keyed by the lowercased subkey name, so CLSIDs stored in upper case still match. Each
        ''' default is expanded per call: with %SystemRoot% as C:\Windows, the second entry gives
        ''' C:\Windows\system32\ie4uinit.exe.
        ''' </summary>
        Private Function GetInstalledComponentsDefaultValue(KeyName As String) As String
            Select Case KeyName.ToLower
                Case "{89820200-ecbd-11cf-8b85-00aa005b4340}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\iernonu.exe")
                Case "{89820200-ecbd-11cf-8b85-00aa005b4383}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\ie4uinit.exe")
                Case "{2c7339cf-2b09-4501-b3f3-f3508c9228ed}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\regsvr32.exe /s %SystemRoot%\system32\mscories.dll")
                Case "{44bba840-cc51-11cf-aafa-00aa00b6015c}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\rundll32.exe advpack.dll,LaunchINFSection %SystemRoot%\INF\msnetmtg.inf,BaseInstall")
                Case "{44bba842-cc51-11cf-aafa-00aa00b6015b}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\rundll32.exe setupqry.dll,SetupCheckComponent")
                Case "{44bba844-cc51-11cf-aafa-00aa00b6015b}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\rundll32.exe advpack.dll,LaunchINFSection %SystemRoot%\INF\mfc42.inf,MFC.CopyFiles")
                Case "{44bba846-cc51-11cf-aafa-00aa00b6015c}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\rundll32.exe advpack.dll,LaunchINFSection %SystemRoot%\INF\iernonu.inf,BaseInstall")
                Case "{44bba852-cc51-11cf-aafa-00aa00b6015c}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\rundll32.exe advpack.dll,LaunchINFSection %SystemRoot%\INF\msconfig.inf,BaseInstall")
                Case "{4a77d7ae-0b72-11d2-8d61-00a0c9686213}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\rundll32.exe advpack.dll,LaunchINFSection %SystemRoot%\INF\dvd.inf,BaseInstall")
                Case "{6bf52a52-394a-11d3-b153-00c04f79faa6}"
                    GetInstalledComponentsDefaultValue =
                        System.Environment.ExpandEnvironmentVariables("%ProgramFiles%\Windows Media Player\wmplayer.exe /Prefetch:7")

                Case Else
                    GetInstalledComponentsDefaultValue = strUnknown
            End Select
        End Function

#End Region

#Region "AppInit_DLLs"
        '** AppInit_DLLs  -- HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\
        Public Sub GetAppInit_DLLs(rootNode As Node)

            ' Separate Try blocks let the disabled list still be read after a failure on the live
            ' key. The Boolean becomes each row's checked state.
            Try
                GetAppInit_DLLItems(rootNode, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows", True)
            Catch ex As Exception

            End Try
            Try
                GetAppInit_DLLItems(rootNode, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows" & "\" & disabledKeyName, False)
            Catch ex As Exception

            End Try

        End Sub

        Public Sub GetAppInit_DLLItems(rootNode As Node, subKeyName As String, enabled As Boolean)

            Try
                Dim mainKey As RegistryKey = Registry.LocalMachine.OpenSubKey(subKeyName)

                If mainKey IsNot Nothing Then
                    ' The value is a single string of DLL paths; when it is empty or missing, no
                    ' rows are added.
                    Dim sysNames As String = CStr(mainKey.GetValue("AppInit_DLLs", ""))
                    If sysNames = "" Then Exit Sub
                    Dim eachDllArray() As String
                    ' Split on commas only and not trimmed, so "a.dll, b.dll" gives rows for
                    ' "a.dll" and " b.dll", keeping the leading space in the value cell.
                    eachDllArray = sysNames.Split(","c)
                    For Each eachSys As String In eachDllArray
                        Dim oneNode As New Node
                        Dim tempName As New Cell
                        Dim tempHive As New Cell
                        Dim tempHKey As New Cell
                        Dim tempValueName As New Cell
                        Dim tempDefaultValue As New Cell
                        Dim tempValue As New Cell
                        Dim tempFileDesc As New Cell
                        Dim tempCompany As New Cell
                        Dim tempImagePath As New Cell
                        Dim tempStatus As New Cell
                        Dim tempVerified As New Cell

                        Try
                            ' Path.GetFileName can throw on characters that are invalid in a path;
                            ' the name is then left empty.
                            tempName.Text = System.IO.Path.GetFileName(eachSys)
                        Catch ex As Exception

                        End Try

                        tempHive.Text = Registry.LocalMachine.ToString
                        tempHKey.Text = subKeyName

                        tempValueName.Text = "AppInit_DLLs"
                        tempValue.Text = eachSys
                        tempDefaultValue.Text = ""
                        tempImagePath.Text = ParseFilePath.GetFileImagePathFromCommandLine(tempValue.Text)
                        tempFileDesc.Text = GetFileDescription(tempImagePath.Text)
                        tempCompany.Text = GetFileCompany(tempImagePath.Text)

                        ' Status is always not default, for live and disabled entries alike, with
                        ' no comparison per entry. Enabled AppInit rows are therefore always
                        ' styled critical.
                        tempStatus.Text = strNotDefault

                        Dim Verified As String = FileDirectoryInfo.GetSigner(tempImagePath.Text)

                        If Verified = "" Then
                            tempVerified.Text = strUnknown
                        ElseIf Verified.ToLower.Contains("microsoft") Then
                            tempVerified.Text = strMicrosoftWindows
                        Else
                            tempVerified.Text = Verified
                        End If

                        oneNode.Text = tempName.Text
                        With oneNode
                            .Cells.Add(tempHive)
                            .Cells.Add(tempHKey)
                            .Cells.Add(tempValueName)
                            .Cells.Add(tempValue)
                            .Cells.Add(tempDefaultValue)
                            .Cells.Add(tempImagePath)
                            .Cells.Add(tempFileDesc)
                            .Cells.Add(tempCompany)
                            .Cells.Add(tempStatus)
                            .Cells.Add(tempVerified)
                        End With
                        WriteAdvTree(rootNode, oneNode, enabled, "32")
                    Next
                End If

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' enabled True moves value from the disabled list back to the live list, and False moves
        ''' it the other way. Returns True when both keys were available and the writes finished,
        ''' False otherwise.
        ''' </summary>
        Public Function DisableOrEnableAppInit_DLLs(enabled As Boolean, value As String) As Boolean
            Dim newList As New ArrayList
            Try

                Dim mainKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows", True)

                ' CreateSubKey opens or creates the holding key, so it exists even when enabling.
                ' It is deleted again below if its list ends up empty.
                Dim disabledSubKey As RegistryKey =
                        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows" & "\" & disabledKeyName)

                If mainKey IsNot Nothing AndAlso disabledSubKey IsNot Nothing Then
                    Dim sysNames As String

                    ' Example: enabling b.dll with live "a.dll" and disabled "b.dll,c.dll" leaves
                    ' live "a.dll,b.dll" and disabled "c.dll".
                    If enabled Then
                        sysNames = CStr(mainKey.GetValue("AppInit_DLLs", ""))
                        If sysNames = "" Then
                            mainKey.SetValue("AppInit_DLLs", value)
                        Else
                            mainKey.SetValue("AppInit_DLLs", sysNames & "," & value)
                        End If

                        Dim tempEach As String = ""
                        ' Removal keeps every entry that is not exactly value before trimming, so
                        ' a case or spacing difference leaves an entry in place, while every exact
                        ' duplicate is removed. An empty list splits into one empty entry, which
                        ' joins back to an empty string.
                        For Each [each] As String In disabledSubKey.GetValue("AppInit_DLLs", "").ToString.Split(","c)
                            If [each] <> value Then
                                newList.Add(Trim([each]))
                            End If
                        Next
                        For i As Int16 = 0 To newList.Count - 1
                            If i = 0 Then
                                tempEach = newList(i)
                            Else
                                tempEach &= "," & newList(i)
                            End If
                        Next
                        ' When nothing remains, the whole holding subkey under Windows is deleted.
                        ' The False argument means no exception is raised if it is already gone.
                        If tempEach <> "" Then
                            disabledSubKey.SetValue("AppInit_DLLs", tempEach)
                        Else

                            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows" & "\" & disabledKeyName, False)
                        End If

                        Return True
                    Else
                        ' Example: disabling a.dll with live "a.dll,b.dll" and no disabled list
                        ' gives disabled "a.dll" and live "b.dll".
                        sysNames = CStr(disabledSubKey.GetValue("AppInit_DLLs", ""))
                        If sysNames = "" Then
                            disabledSubKey.SetValue("AppInit_DLLs", value)
                        Else
                            disabledSubKey.SetValue("AppInit_DLLs", sysNames & "," & value)
                        End If

                        Dim tempEach As String = ""
                        For Each [each] As String In mainKey.GetValue("AppInit_DLLs", "").ToString.Split(","c)
                            If [each] <> value Then
                                newList.Add(Trim([each]))
                            End If
                        Next
                        For i As Int16 = 0 To newList.Count - 1
                            If i = 0 Then
                                tempEach = newList(i)
                            Else
                                tempEach &= "," & newList(i)
                            End If
                        Next
                        ' The live value is always rewritten, possibly as an empty string, never
                        ' deleted.
                        mainKey.SetValue("AppInit_DLLs", tempEach)

                        Return True
                    End If


                End If
            Catch ex As Exception

            End Try
            Return False
        End Function

        ''' <summary>
        ''' Removes every exact occurrence of RestoreValue from the live AppInit_DLLs list and
        ''' writes the rest back, leaving the holding list untouched; "a.dll,b.dll" with a.dll gives
        ''' "b.dll".
        ''' </summary>
        Public Sub RestoreOneValueFromAppInit_DLLs(ByVal RestoreValue As String)
            Try
                Dim newList As New ArrayList

                Dim mainkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows", True)

                If mainkey IsNot Nothing Then
                    Dim tempEach As String = ""
                    For Each [each] As String In mainkey.GetValue("AppInit_DLLs", "").ToString.Split(","c)
                        If [each] <> RestoreValue Then
                            newList.Add(Trim([each]))
                        End If
                    Next
                    For i As Int16 = 0 To newList.Count - 1
                        If i = 0 Then
                            tempEach = newList(i)
                        Else
                            tempEach &= "," & newList(i)
                        End If
                    Next
                    mainkey.SetValue("AppInit_DLLs", tempEach)
                End If

            Catch ex As Exception

            End Try
        End Sub

#End Region

#Region "HKEY_CURRENT_USER  -  Software\Microsoft\Windows NT\CurrentVersion\Winlogon "

        '** HKEY_CURRENT_USER  -  Software\Microsoft\Windows NT\CurrentVersion\Windows 
        Public Sub GetRegistryOther(rootNode As Node)
            ' HKCU load is expected to be ctfmon.exe in the system directory; a missing value adds
            ' no row.
            Dim subKeyName As String = "Software\Microsoft\Windows NT\CurrentVersion\Windows"
            GetValueNameItem(rootNode, Registry.CurrentUser.ToString, subKeyName, "load",
                                 Environment.SystemDirectory & "\ctfmon.exe")
            GetValueNameItem(rootNode, Registry.CurrentUser.ToString, subKeyName & "\" & disabledKeyName, "load",
                                 Environment.SystemDirectory & "\ctfmon.exe")

            subKeyName = "Software\Microsoft\Windows NT\CurrentVersion\Winlogon"
            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName, "UIHost",
                                  "logonui.exe")
            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName & "\" & disabledKeyName, "UIHost",
                                  "logonui.exe")

            ' BootExecute is read as a multi-string shown line by line. With an empty default, any
            ' content reads as not default.
            subKeyName = "SYSTEM\CurrentControlSet\Control\Session Manager"
            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName, "BootExecute",
                             "", False, True)
            GetValueNameItem(rootNode, Registry.LocalMachine.ToString, subKeyName & "\" & disabledKeyName, "BootExecute",
                             "", False, True)

        End Sub
#End Region

        ''' <summary>
        ''' Adds one row for a single named value when it exists under SubKeyName in the hive named
        ''' by MainKeyString, matching the name without case; otherwise it adds nothing.
        ''' </summary>
        Private Sub GetValueNameItem(rootNode As Node, MainKeyString As String, SubKeyName As String,
                                     ValueName As String, DefaultValue As String,
                                     Optional FromValueNameGetInfo As Boolean = False,
                                     Optional IsREG_MULTI_SZ As Boolean = False)
            Try
                Dim oneNode As New Node
                Dim tempName As New Cell
                Dim tempHive As New Cell
                Dim tempHKey As New Cell
                Dim tempValueName As New Cell
                Dim tempValue As New Cell
                Dim tempDefaultValue As New Cell
                Dim tempFileDesc As New Cell
                Dim tempCompany As New Cell
                Dim tempImagePath As New Cell
                Dim tempStatus As New Cell
                Dim tempVerified As New Cell

                Dim MainKey As RegistryKey = Nothing
                Dim SubKey As String = ""
                ' The hive string, such as HKEY_LOCAL_MACHINE from Registry.LocalMachine.ToString,
                ' is turned back into a RegistryKey.
                OperateRegistry.KeyStringToMainRegKeyAndSubKeyString(MainKeyString, MainKey, SubKey)

                If ValueNameExist(MainKey, SubKeyName, ValueName) Then
                    Dim aCells As Cells = oneNode.Cells
                    If FromValueNameGetInfo = True Then
                        tempName.Text = GetClassInfoFromClassID.GetClassName(ValueName)
                    Else
                        tempName.Text = ValueName
                    End If
                    tempHive.Text = MainKeyString
                    tempHKey.Text = SubKeyName
                    tempValueName.Text = ValueName
                    Try
                        Dim subCmd As RegistryKey = MainKey.OpenSubKey(tempHKey.Text)
                        If subCmd IsNot Nothing Then
                            If IsREG_MULTI_SZ = True Then
                                Dim vm() As String
                                ' The data must be a string array. Any other type makes CType
                                ' throw, the catch leaves the value cell empty, and the row is
                                ' still added.
                                vm = CType(subCmd.GetValue(tempValueName.Text, Nothing), String())
                                If vm IsNot Nothing Then
                                    ' Lines are joined with newlines, so {"autocheck autochk *",
                                    ' "x"} becomes two lines in one cell.
                                    For i As Int16 = 0 To vm.Length - 1
                                        If i = 0 Then
                                            tempValue.Text = vm(i)
                                        Else
                                            tempValue.Text &= vbNewLine & vm(i)
                                        End If
                                    Next
                                End If
                            Else
                                tempValue.Text = CStr(subCmd.GetValue(tempValueName.Text, ""))
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    tempDefaultValue.Text = DefaultValue
                    ' Class-ID rows take the image path from the value name, and all other rows
                    ' take it from the value data.
                    If FromValueNameGetInfo = True Then
                        tempImagePath.Text = ParseFilePath.GetFileImagePathFromCommandLine(tempValueName.Text)
                    Else
                        tempImagePath.Text = ParseFilePath.GetFileImagePathFromCommandLine(tempValue.Text)
                    End If
                    tempFileDesc.Text = GetFileDescription(tempImagePath.Text)
                    tempCompany.Text = GetFileCompany(tempImagePath.Text)
                    Dim disabled As Boolean = False

                    ' Disabled is decided from the path alone: any key path containing the holding
                    ' name gets the disabled status and an unchecked box, skipping the default
                    ' comparison.
                    If tempHKey.Text.Contains(disabledKeyName) Then
                        disabled = True
                        tempStatus.Text = strDisabled
                    Else
                        tempStatus.Text = GetCurrentStatus(tempValue.Text, tempDefaultValue.Text)
                    End If

                    Dim Verified As String = FileDirectoryInfo.GetSigner(tempImagePath.Text)

                    If Verified = "" Then
                        tempVerified.Text = strUnknown
                    ElseIf Verified.ToLower.Contains("microsoft") Then
                        tempVerified.Text = strMicrosoftWindows
                    Else
                        tempVerified.Text = Verified
                    End If

                    oneNode.Text = tempName.Text
                    With oneNode
                        .Cells.Add(tempHive)
                        .Cells.Add(tempHKey)
                        .Cells.Add(tempValueName)
                        .Cells.Add(tempValue)
                        .Cells.Add(tempDefaultValue)
                        .Cells.Add(tempImagePath)
                        .Cells.Add(tempFileDesc)
                        .Cells.Add(tempCompany)
                        .Cells.Add(tempStatus)
                        .Cells.Add(tempVerified)
                    End With
                    WriteAdvTree(rootNode, oneNode, Not disabled, "32")
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Relies on the builders' cell order: Cells(6) is the image path used for the icon.
        ''' Checked is set before styling because SetNodeElementStyle reads it.
        ''' </summary>
        Private Sub WriteAdvTree(ByVal rootNode As Node, ByVal addedNode As Node, ByVal checked As Boolean,
                                 ByVal tag As String)
            If addedNode.Cells(6).Text <> "" Then
                addedNode.Image =
                    MyClsIcon.GetFileFolderDefaultImage(addedNode.Cells(6).Text, MyClsIcon.IconSize.Small)
            End If
            addedNode.Tag = tag
            addedNode.CheckBoxVisible = True
            addedNode.Checked = checked

            SetNodeElementStyle(addedNode)
            FormSetting.SetAdvTreeNodeHeight(addedNode)
            rootNode.Nodes.Add(addedNode)
        End Sub

        ''' <summary>
        ''' Unchecked rows get the disabled style whatever their status. Checked rows are critical
        ''' unless their status equals strNormal exactly.
        ''' </summary>
        Public Sub SetNodeElementStyle(node As Node)
            If node.Checked = False Then
                SetAdvTree.SetNodeAsDisabledElementStyle(node)
            Else
                ' Cells are read back by position: index 9 is the status cell added as
                ' tempStatus, and index 6 in WriteAdvTree is the image path. Reordering the
                ' Cells.Add calls in any builder changes what these checks read.
                If node.Cells(9).Text <> strNormal Then
                    SetAdvTree.SetNodeAsCriticalElementStyle(node)
                Else
                    SetAdvTree.SetNodeAsNormalElementStyle(node)
                End If
            End If
        End Sub


        Public Function GetCurrentStatus(Value As String, DefaultValue As String) As String
            ' strUnknown is both the status shown here and the default that callers pass when no
            ' expected value is known. Both sides read the same field after MultiLanguage runs, so
            ' the match still holds in any language.
            If Not DefaultValue = strUnknown Then
                If Value.ToLower = DefaultValue.ToLower Then
                    GetCurrentStatus = strNormal
                Else
                    GetCurrentStatus = strNotDefault
                End If
            Else
                GetCurrentStatus = strUnknown
            End If
        End Function

        ''' <summary>
        ''' Searches the value names under SubKeyName without case and disposes the subkey through
        ''' Using. Any exception, including one from a Nothing MainKey, returns False.
        ''' </summary>
        Private Function ValueNameExist(MainKey As RegistryKey, SubKeyName As String, ValueName As String) As Boolean
            Try
                Using subCmd As RegistryKey = MainKey.OpenSubKey(SubKeyName)
                    If subCmd IsNot Nothing Then
                        Dim values() As String
                        values = subCmd.GetValueNames()
                        For Each value As String In values
                            If value.ToLower = ValueName.ToLower Then Return True
                        Next
                    End If
                End Using
            Catch ex As Exception

            End Try
            Return False
        End Function

        ''' <summary>
        ''' Disabling moves the value from KeyName into KeyName\holding, and enabling strips
        ''' \holding from the path and moves it back, so disabling Shell under ...\Winlogon moves it
        ''' to ...\Winlogon\WINAPP_DISABLED_KEY. A request that does not match the path's current
        ''' state returns False without touching the registry.
        ''' </summary>
        Public Function DisableOrEnableValueName(enabled As Boolean, MainKey As RegistryKey, KeyName As String,
                                                 ValueName As String) As Boolean
            If enabled = False Then
                If KeyName.Contains(disabledKeyName) Then
                    Return False
                Else
                    Return OperateRegistry.MoveValueName(MainKey, KeyName, ValueName, MainKey,
                                                         KeyName & "\" & disabledKeyName, ValueName)
                End If
            Else
                If KeyName.Contains(disabledKeyName) Then
                    Return OperateRegistry.MoveValueName(MainKey, KeyName, ValueName, MainKey,
                                                         KeyName.Replace("\" & disabledKeyName, ""), ValueName)
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Works on whole keys: disabling renames the key into the holding subkey of its parent.
        ''' Enabling renames it back and then removes the holding key once it has no subkeys left.
        ''' </summary>
        Public Function DisableOrEnableKey(enabled As Boolean, mainKey As RegistryKey, keyName As String) As Boolean
            Try

                If enabled = True Then
                    If keyName.Contains(disabledKeyName) = False Then
                        Return False
                    Else
                        Try
                            If Not OperateRegistry.RenameSubKey(mainKey, keyName,
                                                                ConvertKeyPath(enabled, keyName)) Then Return False
                            ' Regex.Split treats the holding name as a pattern; it has only
                            ' letters and underscores, so it matches literally. For
                            ' A\WINAPP_DISABLED_KEY\{x} this gives A\WINAPP_DISABLED_KEY.
                            Dim holdingKeyName As String =
                                    Regex.Split(keyName, disabledKeyName)(0) & disabledKeyName
                            ' The holding key is deleted only when it has no subkeys, so other
                            ' disabled keys under the same parent stay.
                            If mainKey.OpenSubKey(holdingKeyName).GetSubKeyNames.Length = 0 Then _
                                mainKey.DeleteSubKeyTree(holdingKeyName)
                            Return True
                        Catch ex As Exception
                        End Try
                        Return False
                    End If
                Else
                    If keyName.Contains(disabledKeyName) = True Then
                        Return False
                    Else
                        Return OperateRegistry.RenameSubKey(mainKey, keyName,
                                                            ConvertKeyPath(enabled, keyName))
                    End If
                End If
            Catch ex As Exception

            End Try
            Return False
        End Function

        ''' <summary>
        ''' For keys: enabling removes every \holding segment, and disabling inserts the holding
        ''' name before the last segment, so A\B\{x} becomes A\B\WINAPP_DISABLED_KEY\{x}. A path
        ''' without a backslash, such as K, becomes WINAPP_DISABLED_KEY\K.
        ''' </summary>
        Public Function ConvertKeyPath(enabled As Boolean, oldKeyName As String) As String
            Try
                If enabled = True Then
                    Return oldKeyName.Replace("\" & disabledKeyName, "")
                Else
                    Dim tempString() As String = oldKeyName.Split("\"c)
                    Dim keyName As String = tempString(tempString.Length - 1)
                    Return oldKeyName.Substring(0, oldKeyName.Length - keyName.Length) & disabledKeyName & "\" & keyName
                End If
            Catch ex As Exception
            End Try
            Return oldKeyName
        End Function
        ''' <summary>
        ''' For values, the holding key goes at the end of the key path instead, so A\B becomes
        ''' A\B\WINAPP_DISABLED_KEY and back.
        ''' </summary>
        Public Function ConvertValueKeyPath(enabled As Boolean, oldKeyName As String) As String
            Try
                If enabled = True Then
                    Return oldKeyName.Replace("\" & disabledKeyName, "")
                Else
                    Return oldKeyName & "\" & disabledKeyName
                End If
            Catch ex As Exception
            End Try
            Return oldKeyName
        End Function

        ''' <summary>
        ''' Any exception from GetVersionInfo, for example on a missing file, gives an empty string,
        ''' so rows with unresolved paths are still built.
        ''' </summary>
        Private Function GetFileDescription(FileName As String) As String
            Try
                Return FileVersionInfo.GetVersionInfo(FileName).FileDescription
            Catch ex As Exception
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Same fallback as GetFileDescription: any failure reading the version resource gives an
        ''' empty company.
        ''' </summary>
        Private Function GetFileCompany(FileName As String) As String
            Try
                Return FileVersionInfo.GetVersionInfo(FileName).CompanyName
            Catch ex As Exception
            End Try
            Return ""
        End Function
    End Class
End Module
