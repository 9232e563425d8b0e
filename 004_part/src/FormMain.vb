' Converts mail files between the Outlook MSG and EML formats through MailBee's MsgConvert, driven
' by a Windows Forms UI. Browse buttons fill the source path boxes, and each box enables its
' convert button only while it is non-empty. Both convert handlers first call InitializeMailBee,
' which creates one shared converter on first use and reuses it afterwards. MailBeeException
' errors are caught and shown in a message box.
Imports MailBee
Imports MailBee.Outlook

Partial Public Class FormMain

    ''' <summary>
    ''' Stays Nothing until InitializeMailBee succeeds, then is shared by both conversion
    ''' directions.
    ''' </summary>
    Private conv As MsgConvert = Nothing

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Windows Forms and its common file dialogs need a single-threaded apartment.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        Application.Run(New FormMain)
    End Sub

    Private Sub buttonFromMsgFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonFromMsgFile.Click
        If Me.openFileDialogMsg.ShowDialog() = DialogResult.OK Then
            Me.textBoxFromMsg.Text = Me.openFileDialogMsg.FileName
        End If
    End Sub

    Private Sub buttonFromEmlFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonFromEmlFile.Click
        If Me.openFileDialogEml.ShowDialog() = DialogResult.OK Then
            Me.textBoxFromEml.Text = Me.openFileDialogEml.FileName
        End If
    End Sub

    Private Sub textBoxFromMsg_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textBoxFromMsg.TextChanged
        ' Only checks that the text is non-empty; the path is not checked to exist.
        Me.buttonConvertFromMsgToEml.Enabled = (Me.textBoxFromMsg.Text.Length > 0)
    End Sub

    Private Sub textBoxFromEml_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textBoxFromEml.TextChanged
        Me.buttonConvertFromEmlToMsg.Enabled = (Me.textBoxFromEml.Text.Length > 0)
    End Sub

    Private Sub buttonConvertFromMsgToEml_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonConvertFromMsgToEml.Click
        If Not Me.InitializeMailBee() Then
            Return
        End If

        Try
            ' The radio button chooses between writing an EML file and previewing the parsed
            ' message.
            If Me.radioButtonSaveFile.Checked Then
                If Me.saveFileDialogEml.ShowDialog() = DialogResult.OK Then
                    Me.conv.MsgToEml(Me.textBoxFromMsg.Text, Me.saveFileDialogEml.FileName)
                    MessageBox.Show("Conversion completed")
                End If
            Else
                Dim msg As MailBee.Mime.MailMessage = Me.conv.MsgToMailMessage(Me.textBoxFromMsg.Text)
                ' Using disposes the viewer once its modal dialog closes.
                Using dialog As New FormViewMsg(msg)
                    dialog.ShowDialog()
                End Using
            End If
        Catch ex As MailBeeException
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    Private Sub buttonConvertFromEmlToMsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonConvertFromEmlToMsg.Click
        If Not Me.InitializeMailBee() Then
            Return
        End If

        ' Cancelling the save dialog skips the conversion silently.
        If Me.saveFileDialogMsg.ShowDialog() = DialogResult.OK Then
            Try
                Me.conv.EmlToMsg(Me.textBoxFromEml.Text, Me.saveFileDialogMsg.FileName)
                MessageBox.Show("Conversion completed")
            Catch ex As MailBeeException
                MessageBox.Show(ex.Message, "Error")
            End Try
        End If
    End Sub

    Private Function InitializeMailBee() As Boolean
        ' Once the converter exists, later edits to the license key box are not applied.
        If Not Me.conv Is Nothing Then
            Return True
        Else
            Try
                ' An empty box leaves the global license key as it already is.
                If Me.textBoxLicenseKey.Text.Length > 0 Then
                    MailBee.Global.LicenseKey = Me.textBoxLicenseKey.Text
                End If
                Me.conv = New MsgConvert()
                Return True
            Catch ex As MailBeeException
                MessageBox.Show(ex.Message, "Error")
                ' conv stays Nothing here, so the next click tries again.
                Return False
            End Try
        End If
    End Function

End Class
