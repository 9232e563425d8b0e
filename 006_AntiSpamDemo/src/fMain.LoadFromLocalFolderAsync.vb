' Reads .EML files from localFolder into msgs, asking for a folder first when none is set, and
' takes only the last files of GetFiles' result, up to the max-count box. Clearing
' isOperationInProgress between files stops the loop but keeps the messages already loaded.
Option Strict Off
Option Explicit On

Imports MailBee.Mime
Imports System.IO

Partial Public Class fMain
    Inherits System.Windows.Forms.Form

#Region "Load from .EML Folder"

    Private Async Function LoadFromLocalFolderAsync() As Task
        Dim msgFiles As String()
        Dim msgsToLoadCount As Integer

        If localFolder = String.Empty Then
            If Not SelectLocalFolder(True) Then Exit Function
        End If

        If Not Directory.Exists(localFolder) Then
            MessageBox.Show("The folder does not exist")
            Exit Function
        End If

        msgFiles = Directory.GetFiles(localFolder, "*.EML")

        msgsToLoadCount = IIf(nudMaxMsgCount.Value > msgFiles.Length, msgFiles.Length, Convert.ToInt32(nudMaxMsgCount.Value))
        If msgsToLoadCount = 0 Then
            MessageBox.Show("The folder does not contain .EML files.")
            Exit Function
        End If

        pbLoading.Maximum = msgsToLoadCount
        lStatus.Text = "Reading " + msgsToLoadCount.ToString + " .EML file(s)"

        ' With 40 files and a box of 10, msgsToLoadCount is 10 and fileIndex runs from 30 to 39.
        For fileIndex As Integer = msgFiles.Length - msgsToLoadCount To msgFiles.Length - 1
            Dim msg As New MailMessage()
            Await msg.LoadMessageAsync(msgFiles(fileIndex))

            msgs.Add(msg)
            pbLoading.Value += 1
            If Not isOperationInProgress Then Exit For
        Next
    End Function

#End Region
End Class
