' Loads spam.dat and nonspam.dat from databaseFolder into bayes once the licence check passes.
' Unsaved training is discarded only when the user answers Yes, and a folder is asked for if none
' is set. The trailing backslash is trimmed so each "\" join gives a single separator.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class fMain
    Inherits System.Windows.Forms.Form

    Private Async Function OpenDatabase() As Task
        If Not SetLicense(True, False, False) Then Exit Function

        If isTrainingNotSaved Then
            If System.Windows.Forms.MessageBox.Show(Me, "The results of the training have not yet been saved into the database." + ControlChars.NewLine + _
                "Discard the changes and open another database?", "Warning", MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.Yes Then
                Exit Function
            End If
        End If

        If databaseFolder = String.Empty Then
            If Not SelectDatabaseFolder(True) Then Exit Function
        End If

        If Not Directory.Exists(databaseFolder) Then
            MessageBox.Show("The folder does not exist")
            Exit Function
        End If

        databaseFolder = RTrimBackSlash(databaseFolder)

        ' Loading goes ahead when either file exists; with only spam.dat present this check still
        ' passes.
        If Not File.Exists(databaseFolder + "\spam.dat") AndAlso Not File.Exists(databaseFolder + "\nonspam.dat") Then
            MessageBox.Show("No database files found.")
            Exit Function
        End If

        Await bayes.LoadDatabaseAsync(databaseFolder + "\spam.dat", databaseFolder + "\nonspam.dat")
        lDatabaseStatus.Text = "Database loaded"
    End Function
End Class
