' Stand-in for the maker's W10MPCL library, which can't be had: the members this program calls,
' written from their callers and doing their work with the framework and the registry.
Imports System.Security.Cryptography.X509Certificates
Imports DevComponents.AdvTree

Namespace W10MPCL
    Public Class SoftwareInfo
        Public Shared ReadOnly SubProgramRegistryConfigKey As String = "HKEY_CURRENT_USER\Software\StartupManager"
    End Class

    Public Class PublicEnum
        Public Enum EnumBootArg
            DeleteItems
        End Enum
    End Class

    Public Class FormSetting
        ''' <summary>Runs a new T as the application's main window.</summary>
        Public Shared Sub SubMainStart(Of T As {Form, New})()
            Application.EnableVisualStyles()
            Application.Run(New T)
        End Sub

        ''' <summary>Runs a new T as the application's main window, with no taskbar entry.</summary>
        Public Shared Sub SubMainStartNotShowOnTaskbar(Of T As {Form, New})()
            Application.EnableVisualStyles()
            Dim form As New T
            form.ShowInTaskbar = False
            Application.Run(form)
        End Sub

        ''' <summary>The stand-in tree has one row height for all nodes, so a node keeps it.</summary>
        Public Shared Sub SetAdvTreeNodeHeight(ByVal node As Node)
        End Sub
    End Class

    Public Class MultiLanguage
        Public Enum LanguageType
            English
        End Enum

        Public Shared CurrentLanguage As String = LanguageType.English.ToString
        Public Shared C5_DISABLED As String = "Disabled"
        Public Shared C21_VALUE_NOT_EQUAL_TO_DEFAULT_VALUE As String = "Value not equal to default"
        Public Shared C43_Microsoft_Windows As String = "Microsoft Windows"
        Public Shared C110_UNKNOWN As String = "Unknown"
        Public Shared C275_NORMAL As String = "Normal"

        ''' <summary>Only the English texts ship with this stand-in, so a text keeps its English form.</summary>
        Public Shared Sub StringUpdateLangText(ByRef text As String, ByVal index As Integer)
        End Sub
    End Class

    Public Class ParseFilePath
        Inherits W7MPCL.ParseFilePath
    End Class

    Public Class MyClsIcon
        Inherits W7MPCL.MyClsIcon

        ''' <summary>The file's icon as an image, or the application icon where the file gives none.</summary>
        Public Shared Function GetFileFolderDefaultImage(ByVal fileName As String, ByVal size As IconSize) As Image
            Try
                Return GetDefaultIcon(fileName, size, "").ToBitmap()
            Catch ex As Exception
                Return New Icon(SystemIcons.Application, If(size = IconSize.Small, 16, 32), If(size = IconSize.Small, 16, 32)).ToBitmap()
            End Try
        End Function
    End Class

    Public Class GetClassInfoFromClassID
        ''' <summary>The class's name from HKEY_CLASSES_ROOT\CLSID, "" when it is not registered.</summary>
        Public Shared Function GetClassName(ByVal classId As String) As String
            Using key As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & classId)
                If key Is Nothing Then Return ""
                Return CStr(key.GetValue("", ""))
            End Using
        End Function
    End Class

    Public Class GetResourceStringFromFile
        ''' <summary>
        ''' An indirect string ("@file,-id") names a string resource of a Windows file, which this
        ''' host has no loader for, so it gives "" and the caller falls back; any other string comes
        ''' back as it is.
        ''' </summary>
        Public Shared Function GetResourceFromIndirectString(ByVal text As String) As String
            If text.StartsWith("@") Then Return ""
            Return text
        End Function
    End Class

    Public Class FileDirectoryInfo
        ''' <summary>The signer named in the file's Authenticode certificate, "" when it is unsigned.</summary>
        Public Shared Function GetSigner(ByVal fileName As String) As String
            Try
                Dim subject As String = X509Certificate.CreateFromSignedFile(fileName).Subject
                For Each part As String In subject.Split(","c)
                    If part.Trim().StartsWith("CN=") Then Return part.Trim().Substring(3)
                Next
                Return subject
            Catch ex As Exception
                Return ""
            End Try
        End Function
    End Class

    Public Class OperateRegistry
        ''' <summary>Splits "HKEY_...\sub\key" into the hive's key and the path below it.</summary>
        Public Shared Sub KeyStringToMainRegKeyAndSubKeyString(ByVal keyString As String, ByRef mainKey As RegistryKey, ByRef subKey As String)
            Dim parts() As String = keyString.Split(New Char() {"\"c}, 2)
            For Each hive As RegistryKey In {Registry.ClassesRoot, Registry.CurrentUser, Registry.LocalMachine, Registry.Users, Registry.CurrentConfig}
                If String.Equals(hive.Name, parts(0), StringComparison.OrdinalIgnoreCase) Then mainKey = hive
            Next
            subKey = If(parts.Length > 1, parts(1), "")
        End Sub

        ''' <summary>Moves a value, keeping its kind; False when it can't be moved.</summary>
        Public Shared Function MoveValueName(ByVal sourceMainKey As RegistryKey, ByVal sourceKeyName As String, ByVal sourceValueName As String,
                                             ByVal targetMainKey As RegistryKey, ByVal targetKeyName As String, ByVal targetValueName As String) As Boolean
            Try
                Using source As RegistryKey = sourceMainKey.OpenSubKey(sourceKeyName, True)
                    Dim kind As RegistryValueKind = source.GetValueKind(sourceValueName)
                    Using target As RegistryKey = targetMainKey.CreateSubKey(targetKeyName)
                        target.SetValue(targetValueName, source.GetValue(sourceValueName, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames), kind)
                    End Using
                    source.DeleteValue(sourceValueName)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Moves a key with its values and subkeys to a new path; False when it can't be moved.</summary>
        Public Shared Function RenameSubKey(ByVal mainKey As RegistryKey, ByVal oldKeyName As String, ByVal newKeyName As String) As Boolean
            Try
                Using source As RegistryKey = mainKey.OpenSubKey(oldKeyName)
                    If source Is Nothing Then Return False
                    CopyKey(source, mainKey.CreateSubKey(newKeyName))
                End Using
                mainKey.DeleteSubKeyTree(oldKeyName)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Shared Sub CopyKey(ByVal source As RegistryKey, ByVal target As RegistryKey)
            For Each name As String In source.GetValueNames()
                target.SetValue(name, source.GetValue(name, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames), source.GetValueKind(name))
            Next
            For Each name As String In source.GetSubKeyNames()
                CopyKey(source.OpenSubKey(name), target.CreateSubKey(name))
            Next
            target.Close()
        End Sub
    End Class

    Public Class SetAdvTree
        Public Shared Sub SetNodeAsDisabledElementStyle(ByVal node As Node)
            node.ForeColor = SystemColors.GrayText
        End Sub

        Public Shared Sub SetNodeAsCriticalElementStyle(ByVal node As Node)
            node.ForeColor = Color.Red
        End Sub

        Public Shared Sub SetNodeAsNormalElementStyle(ByVal node As Node)
            node.ForeColor = Color.Empty
        End Sub
    End Class
End Namespace
