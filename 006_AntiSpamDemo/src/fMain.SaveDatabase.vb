' Saves bayes to spam.dat and nonspam.dat in databaseFolder, but only when isTrainingNotSaved
' shows there is unsaved training. The flag is cleared only after the awaited save finishes, so
' OpenDatabase stops warning about unsaved training from then on.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class fMain
    Inherits System.Windows.Forms.Form

    Private Async Function SaveDatabase() As Task
        If Not SetLicense(True, False, False) Then Exit Function

        If Not isTrainingNotSaved Then
            MessageBox.Show("Nothing trained yet.")
            Exit Function
        End If

        If databaseFolder = String.Empty Then
            If Not SelectDatabaseFolder(True) Then Exit Function
        End If

        If Not Directory.Exists(databaseFolder) Then
            MessageBox.Show("The folder does not exist")
            Exit Function
        End If

        databaseFolder = RTrimBackSlash(databaseFolder)

        Await bayes.SaveDatabaseAsync(databaseFolder + "\spam.dat", databaseFolder + "\nonspam.dat")
        lDatabaseStatus.Text = "Database saved"
        isTrainingNotSaved = False
    End Function

End Class
