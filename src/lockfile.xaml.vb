' Shows a WPF window of buttons that rename and lock data files in subfolders of the application's
' brariren directory. Loading the window fills CheckFolderandFile.folderpath, and every handler
' indexes it to pick a subfolder: 0 for Bible, 7 commentary, 6 crf, 1 data and 3 map. Each content
' type has a rename step, which passes a source and a target extension to EncryptFile.FileRename,
' and a lock step, which passes that target extension to EncryptFile.BrarirenLockfile. Because of
' this, rename must run before lock. A separate browse button hands one chosen file to
' EncryptFile.unlock.
Imports System.Windows
Imports System.IO
Public Class Lockfile
    Private Sub BibleRename_Click(sender As Object, e As RoutedEventArgs) Handles BibleRename.Click

        ' Passes .mdb as the source and .bem as the target extension; BIbleLock_Click locks by
        ' .bem, so this must run first.
        EncryptFile.FileRename(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\", 4, ".mdb", ".bem")
        MsgBox("Bible Rename finished")
    End Sub
    ''' <summary>
    ''' Runs before any button can be clicked, so the handlers can rely on folderpath being filled,
    ''' and indexes 0, 1, 3, 6 and 7 must exist in it.
    ''' </summary>
    Private Sub Lockfile_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Call CheckFolderandFile.fillfolderpath()
    End Sub
    Private Sub BIbleLock_Click(sender As Object, e As RoutedEventArgs) Handles BIbleLock.Click

        ' Locks the .bem files and then the .idx files of the same folder; each extension needs
        ' its own call.
        EncryptFile.BrarirenLockfile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\", 4, ".bem")
        EncryptFile.BrarirenLockfile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\", 4, ".idx")
        MsgBox("Bible Encrypting finished")
    End Sub

    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
        EncryptFile.FileRename(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(7) & "\", 4, ".mdb", ".cem")
        MsgBox("Commentary Rename finished")
    End Sub

    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        EncryptFile.BrarirenLockfile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(7) & "\", 4, ".cem")
        EncryptFile.BrarirenLockfile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(7) & "\", 4, ".idx")
        MsgBox("Commentary Encrypting finished")
    End Sub

    Private Sub Renamecrf_Click(sender As Object, e As RoutedEventArgs) Handles Renamecrf.Click
        EncryptFile.FileRename(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(6) & "\", 4, ".mdb", ".crf")
        MsgBox("crf Rename finished")
    End Sub

    Private Sub Lockcrf_Click(sender As Object, e As RoutedEventArgs) Handles Lockcrf.Click

        ' Only .crf files are locked here; unlike the Bible, commentary and map steps, no .idx
        ' pass follows.
        EncryptFile.BrarirenLockfile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(6) & "\", 4, ".crf")
        MsgBox("crf Encrypting finished")
    End Sub

    Private Sub Renamedata_Click(sender As Object, e As RoutedEventArgs) Handles Renamedata.Click
        EncryptFile.FileRename(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\", 4, ".mdb", ".dat")
        MsgBox("data Rename finished")
    End Sub

    Private Sub Lockdata_Click(sender As Object, e As RoutedEventArgs) Handles Lockdata.Click
        ' As with crf, no .idx pass follows the .dat files.
        EncryptFile.BrarirenLockfile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\", 4, ".dat")
        MsgBox("data Encrypting finished")
    End Sub

    Private Sub RenameMap_Click(sender As Object, e As RoutedEventArgs) Handles RenameMap.Click
        ' Map images go from .jpg to .jpm rather than from .mdb.
        EncryptFile.FileRename(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(3) & "\", 4, ".jpg", ".jpm")
        MsgBox("Map Rename finished")
    End Sub

    Private Sub LockMap_Click(sender As Object, e As RoutedEventArgs) Handles LockMap.Click
        EncryptFile.BrarirenLockfile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(3) & "\", 4, ".jpm")
        EncryptFile.BrarirenLockfile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(3) & "\", 4, ".idx")
        MsgBox("Map Encrypting finished")
    End Sub

    Private Sub BrowsFile_Click(sender As Object, e As RoutedEventArgs) Handles BrowsFile.Click
        ' A Windows Forms dialog is used from WPF; FilterIndex 1 selects the filter's first entry,
        ' so only .exp files show at first.
        Dim ofd As New System.Windows.Forms.OpenFileDialog()
        With ofd
        .Filter = "Export files (*.exp)|*.exp|All files (*.*)|*.*"
        .FilterIndex = 1
        .Title = "Open File Dialog"
        End With
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Runs only when the user confirms, so a cancelled dialog unlocks nothing.
            EncryptFile.unlock(ofd.FileName)
        End If
        ' Dispose sits outside the If, so it runs whether the dialog was confirmed or cancelled.
        ofd.Dispose()
        ofd = Nothing
    End Sub
End Class
