' Dialog that adds a startup entry, or edits the one selected in the main form's startup list. On
' load it fills the section choices, then either copies the selected row's fields or sets
' defaults, so the shared main-form reference must be set before the form loads. The target box
' drives the icon preview and seeds the file picker. OK writes the entry and has the main form
' reload its list.
Imports System.IO
Imports W7MPCL
Public Class frmAdd

    Public Shared objFrmMain As frmMain
    Dim MyClsAutoRun As New MyClsAutoRun
    ''' <summary>
    ''' Stays False while Load fills the fields, so setting the target text there does not redraw
    ''' the icon; in edit mode the icon comes from the row's image path instead.
    ''' </summary>
    Dim bolAutoFileImage As Boolean

    Private Sub frmAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cboSection.Items.Add("Registry\All Users\Run")
        cboSection.Items.Add("Registry\All Users\RunOnce")
        cboSection.Items.Add("Registry\Current User\Run")
        cboSection.Items.Add("Registry\Current User\RunOnce")
        ' The Wow64 registry sections are offered only when the system is detected as x64.
        If Detect_x86orx64.Detect_x86x64() = "x64" Then
            '64位系统
            cboSection.Items.Add("Registry\All Users\Run-Wow64")
            cboSection.Items.Add("Registry\All Users\RunOnce-Wow64")
        End If
        cboSection.Items.Add("Startup folder\All Users")
        cboSection.Items.Add("Startup folder\Current User")

        ' The caption decides the mode. In edit mode the first selected row supplies name, target,
        ' section and icon image path from subitems 0, 1, 3 and 5.
        If Me.Text = "Правка" Then
            txtName.Text = objFrmMain.livStartup.SelectedItems(0).SubItems(0).Text
            txtTarget.Text = objFrmMain.livStartup.SelectedItems(0).SubItems(1).Text
            cboSection.Text = objFrmMain.livStartup.SelectedItems(0).SubItems(3).Text
            Dim strFImage As String = objFrmMain.livStartup.SelectedItems(0).SubItems(5).Text
            Try
                ' A missing or unreadable image leaves the preview unchanged, because the error is
                ' swallowed.
                picImage.Image = MyClsIcon.GetDefaultIcon(strFImage, MyClsIcon.IconSize.Large, "").ToBitmap()
            Catch
            End Try
        Else
            txtName.Text = "New Application"
            txtTarget.Text = ""
            cboSection.Text = "Registry\All Users\Run"
        End If
        bolAutoFileImage = True
    End Sub

    Private Sub picOpenFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picOpenFile.Click
        Dim strTarget As String
        Try
            ' The picker opens at the target's folder only if the parsed path exists. A
            ' nonexistent path falls back to Program Files, and an empty path or a parse error
            ' leaves the dialog settings as they were.
            strTarget = ParseFilePath.GetFileImagePathFromCommandLine(txtTarget.Text)
            If strTarget <> "" Then
                'Проверьте файл и объявите его как файл по умолчанию 【OpenFileDialog】
                If File.Exists(strTarget) Then
                    OpenFileDialog1.InitialDirectory = Path.GetDirectoryName(strTarget)
                    OpenFileDialog1.FileName = strTarget
                Else
                    OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                End If
            End If
        Catch
        End Try
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtTarget.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub txtTarget_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTarget.TextChanged
        If bolAutoFileImage = True Then
            Try
                picImage.Image = MyClsIcon.GetDefaultIcon(ParseFilePath.GetFileImagePathFromCommandLine(txtTarget.Text), MyClsIcon.IconSize.Large, "").ToBitmap()
            Catch
            End Try
        End If
    End Sub
    Private Sub btnXOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXOK.Click
        Try
            ' A failed check exits before Close, so the dialog stays open for correction.
            If txtName.Text = "" Then
                MessageBox.Show("Application name unavailable!", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If txtTarget.Text = "" Then
                MessageBox.Show("The target unavailable!", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If cboSection.Text = "" Then
                MessageBox.Show("The section unavailable!", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Dim bAutoRun As Boolean
            ' Editing deletes the old entry first and keeps its checked state, while new entries
            ' start enabled.
            If Me.Text = "Правка" Then
                bAutoRun = objFrmMain.livStartup.SelectedItems(0).Checked
                MyClsAutoRun.DeleteSelectItem(objFrmMain.livStartup.SelectedItems(0))
                ListViewMoveToNext.DeleteMoveToNext(objFrmMain.livStartup)
            Else
                bAutoRun = True
            End If
            MyClsAutoRun.AddAutoItem(MyClsAutoRun.GetKeyLocation(cboSection.Text, bAutoRun, True), txtName.Text, txtTarget.Text)
            ' Reloading the main list shows the change; after any exception the message is shown
            ' and the form still closes.
            objFrmMain.GetAutoRun()
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Close()
    End Sub

    Private Sub btnXCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXCancel.Click
        Me.Close()
    End Sub

End Class
