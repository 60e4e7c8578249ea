Imports System.Reflection

' The tests share the registry and the startup folders, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Base of the tests. Each ends by removing the registry keys and startup folders that it seeded
''' or that the program wrote; the README's test command points the registry at a new folder.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    ''' <summary>The texts of the message boxes that WithDialog closed.</summary>
    Protected ReadOnly MessageTexts As New List(Of String)

    Protected Shared Function ShowMain() As frmMain
        Dim main As New frmMain
        main.Show()
        Return main
    End Function

    Protected Shared Function Row(ByVal main As frmMain, ByVal name As String) As ListViewItem
        Return main.livStartup.Items.Cast(Of ListViewItem)().SingleOrDefault(Function(item) item.Text = name)
    End Function

    ''' <summary>
    ''' Runs open, which shows a modal T, and does act on it once it is up. Message boxes shown
    ''' meanwhile are closed, and their texts kept in MessageTexts.
    ''' </summary>
    Protected Sub WithDialog(Of T As Form)(ByVal open As Action, ByVal act As Action(Of T))
        Using dialogTimer As New Timer With {.Interval = 50}, boxTimer As New Timer With {.Interval = 50}
            AddHandler dialogTimer.Tick, Sub()
                                             Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                             If dialog Is Nothing Then Return
                                             dialogTimer.Stop()
                                             act(dialog)
                                         End Sub
            AddHandler boxTimer.Tick, Sub()
                                          For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(form) form.GetType().Name = "MessageBoxForm").ToList()
                                              MessageTexts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                              box.Close()
                                          Next
                                      End Sub
            dialogTimer.Start()
            boxTimer.Start()
            open()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE", False)
        Registry.LocalMachine.DeleteSubKeyTree("SYSTEM", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software", False)
        Registry.ClassesRoot.DeleteSubKeyTree("CLSID", False)
        For Each folder As String In {StartupPaths.AllUsersStartupFolder, StartupPaths.AllUsersDisableStartupFolder}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
    End Sub
End Class
