' A Windows Forms demo that sends and reads S/MIME mail with the MailBee components. Sending fills
' the form's SMTP message from the text boxes and hands it to an SMIME object, which signs and
' then encrypts it as the check boxes ask. The result is put back on the SMTP object before
' connecting. Receiving fetches the newest POP3 message, decrypts it if needed, verifies any
' signature and shows its fields. Certificate search values come from InputCert dialogs and live
' in form fields; the private set is shared by signing and decrypting, so picking one overwrites
' the other.
Namespace SMIME_Demo

Public Class FormMain

	''' <summary>
	''' Form-level mail objects are reused across clicks; each click sets the license key and server
	''' name again before connecting.
	''' </summary>
	Private oSmtp As New MailBee.SMTPClass()
	Private oPop3 As New MailBee.POP3Class()
	''' <summary>
	''' Search values for the certificate with a private key, used both to sign outgoing mail and to
	''' decrypt incoming mail; filled by an InputCert dialog opened with True, and empty until then.
	''' </summary>
	Private privateCertStoreName As String = String.Empty
	Private privateCertStoreType As Integer = 0
	Private privateCertIssuedTo As String = String.Empty
	Private privateCertIssuedBy As String = String.Empty
	Private privateCertFriendlyName As String = String.Empty
	Private privateCertPassword As String = String.Empty
	''' <summary>
	''' Search values for the recipient's certificate used for encryption; no password is kept,
	''' since AddRecipientCert takes none.
	''' </summary>
	Private publicCertStoreName As String = String.Empty
	Private publicCertStoreType As Integer = 0
	Private publicCertIssuedTo As String = String.Empty
	Private publicCertIssuedBy As String = String.Empty
	Private publicCertFriendlyName As String = String.Empty

	<STAThread()> _
	Public Shared Sub Main()
		Application.Run(New FormMain)
	End Sub

	Public Sub New()
		'
		' Required for Windows Form Designer support
		'
		InitializeComponent()
	End Sub

	''' <summary>
	''' Codes outside 41 to 49 leave the text empty, but the raw SMIMEError and SMIMESpecificError
	''' are always shown, so code 50 appears as " SMIMEError = 50, SMIMESpecificError = ...".
	''' </summary>
	Private Sub DisplayError(ByVal smime As MailBee.SMIMEClass)
		Dim errDesc As String = String.Empty
		Select Case smime.SMIMEError
			Case 41 : errDesc = "The message has incorrect digital signature."
			Case 42 : errDesc = "The specified certificate's storage was not found."
			Case 43 : errDesc = "The encryption of the message has failed."
			Case 44 : errDesc = "The decryption of the message has failed."
			Case 45 : errDesc = "The signing of the message has failed."
			Case 46 : errDesc = "The wrong password was specified to access the PFX certificate's storage."
			Case 47 : errDesc = "The digital certificate was not found."
			Case 48 : errDesc = "The specified license key is invalid."
			Case 49 : errDesc = "The specific SMIME error has occurred."
		End Select

		Windows.Forms.MessageBox.Show(String.Format("{0} SMIMEError = {1}, SMIMESpecificError = {2}", errDesc, smime.SMIMEError, smime.SMIMESpecificError))
	End Sub

	''' <summary>
	''' Takes either mail object as Object and branches on its runtime type; the locals shadow the
	''' form fields but point at the object passed in. Listed codes get fixed text, any other falls
	''' back to the object's own ErrDesc, and the server's reply is added on a second line only when
	''' it is not empty.
	''' </summary>
	Public Sub DisplayMailerError(ByVal oMailer As Object)

		Dim oPop3 As MailBee.POP3Class
		Dim oSmtp As MailBee.SMTPClass
		Dim sError As String
		Dim lErrorCode As Integer

		If TypeOf oMailer Is MailBee.SMTPClass Then

			oSmtp = CType(oMailer, MailBee.SMTPClass)
			Select Case oSmtp.ErrCode
				Case 3 : sError = "No machine under this name"
				Case 4 : sError = "No such IP or SMTP service is not available"
				Case 5 : sError = "Timeout occured"
				Case 6 : sError = "Connection aborted by the server"
				Case 8 : sError = "Unknown connection error"
				Case 111 : sError = "Authentication is not supported"
				Case 112 : sError = "Unsupported authentication method"
				Case 113 : sError = "Unknown authentication error"
				Case 114 : sError = "Wrong password or username"
				Case 115 : sError = "Local machine name not resolved"
				Case 116 : sError = "Unknown SMTP Error"
				Case 121 : sError = "At least one sender and recipient must be specified"
				Case 122 : sError = "The sender specified is not allowed by this mail server"
				Case 123 : sError = "One or more recipients were rejected by the mail server"
				Case Else : sError = oSmtp.ErrDesc
			End Select

			If oSmtp.ServerResponse <> "" Then
				Windows.Forms.MessageBox.Show(String.Format("{0}, Error#{1}" & vbCrLf & "Server Responded: {2}", sError, oSmtp.ErrCode, oSmtp.ServerResponse), "SMTP Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
			Else
				Windows.Forms.MessageBox.Show(String.Format("{0}, Error#{1}", sError, oSmtp.ErrCode), "SMTP Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
			End If

		ElseIf TypeOf oMailer Is MailBee.POP3Class Then

			oPop3 = CType(oMailer, MailBee.POP3Class)
			lErrorCode = oPop3.ErrCode
			Select Case lErrorCode
				Case 3 : sError = "No machine under this name"
				Case 4 : sError = "No such IP or POP3 service is not available"
				Case 5 : sError = "Timeout occured"
				Case 6 : sError = "Connection aborted by the server"
				Case 8 : sError = "Unknown connection error"
				Case 213 : sError = "Wrong password or username"
				Case Else : sError = oPop3.ErrDesc
			End Select

			If oPop3.ServerResponse <> "" Then
				Windows.Forms.MessageBox.Show(String.Format("{0}, Error#{1}" & vbCrLf & "Server Responded: {2}", sError, oPop3.ErrCode, oPop3.ServerResponse), "POP3 Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
			Else
				Windows.Forms.MessageBox.Show(String.Format("{0}, Error#{1}", sError, oPop3.ErrCode), "POP3 Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
			End If

		Else
			' Reached for anything that is neither an SMTP nor a POP3 object.
			Windows.Forms.MessageBox.Show("Unknown Error", "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
		End If
	End Sub

	Private Sub buttonSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSend.Click

		' A fresh SMIME object per click, so no signing or encryption state carries over from an
		' earlier send.
		Dim oSMIME As New MailBee.SMIMEClass()

		oSMIME.LicenseKey = textBoxLicenseKey.Text
		' Nothing is sent when the license check fails.
		If Not oSMIME.Licensed Then
			Windows.Forms.MessageBox.Show("S/MIME License key is invalid or expired", "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
			Return
		End If

		oSmtp.LicenseKey = textBoxLicenseKey.Text
		oSmtp.ServerName = textBoxSMTPServer.Text

		' When the box is clear, the user name and password from any earlier send stay on the
		' object but are not set again.
		If checkBoxUseSMTPAuth.Checked Then
			oSmtp.AuthMethod = 2
			oSmtp.UserName = textBoxSMTPUserName.Text
			oSmtp.Password = textBoxSMTPPassword.Text
		Else
			oSmtp.AuthMethod = 0
		End If

		oSmtp.Message.FromAddr = textBoxSMTPFrom.Text
		oSmtp.Message.ToAddr = textBoxSMTPTo.Text
		oSmtp.Message.Subject = textBoxSMTPSubject.Text
		oSmtp.Message.BodyText = textBoxSMTPBody.Text

		' The SMIME object works on its own Message; the result is copied back to the SMTP object
		' further down, so Send transmits the signed or encrypted form.
		oSMIME.Message = oSmtp.Message

		' Signing runs before encryption, so with both boxes checked the signature ends up inside
		' the encrypted message; receiving mirrors this by decrypting before verifying.
		If checkBoxSign.Checked Then
			oSMIME.SelectSenderCert(privateCertStoreName, privateCertStoreType, privateCertIssuedTo, privateCertIssuedBy, privateCertFriendlyName, privateCertPassword)
			oSMIME.Sign()

			' A nonzero value in either error property counts as failure, and the click stops
			' before connecting.
			If oSMIME.SMIMEError <> 0 Or oSMIME.SMIMESpecificError <> 0 Then
				DisplayError(oSMIME) : Return
			End If
		End If

		If checkBoxEncrypt.Checked Then
			oSMIME.AddRecipientCert(publicCertStoreName, publicCertStoreType, publicCertIssuedTo, publicCertIssuedBy, publicCertFriendlyName)
			oSMIME.Encrypt()

			If oSMIME.SMIMEError <> 0 Or oSMIME.SMIMESpecificError <> 0 Then
				DisplayError(oSMIME) : Return
			End If
		End If

		oSmtp.Message = oSMIME.Message

		' Disconnect runs after Send whether or not sending succeeded, but not when Connect
		' failed.
		If oSmtp.Connect() Then
			If oSmtp.Send() Then
				Windows.Forms.MessageBox.Show("The message was sent successfully", "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
			Else
				DisplayMailerError(oSmtp)
			End If
			oSmtp.Disconnect()
		Else
			DisplayMailerError(oSmtp)
		End If
	End Sub

	Private Sub buttonGetLastEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonGetLastEmail.Click

		' The labels are reset first so an early return does not show the previous message's
		' results.
		labelEncrypted.Text = "No"
		labelSignature.Text = "None"
		Dim oSMIME As New MailBee.SMIMEClass()
		Dim oMsg As New MailBee.MessageClass()

		oSMIME.LicenseKey = textBoxLicenseKey.Text
		If Not oSMIME.Licensed Then
			Windows.Forms.MessageBox.Show("S/MIME License key is invalid or expired", "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
			Return
		End If

		oPop3.LicenseKey = textBoxLicenseKey.Text
		oPop3.ServerName = textBoxPOP3Server.Text
		oPop3.UserName = textBoxPOP3UserName.Text
		oPop3.Password = textBoxPOP3Password.Text

		If oPop3.Connect(oPop3.ServerName, oPop3.PortNumber, oPop3.UserName, oPop3.Password) Then

			If oPop3.MessageCount > 0 Then

				' Asking for number MessageCount fetches the newest message; with 5 messages in
				' the box it retrieves number 5.
				oMsg = oPop3.RetrieveSingleMessage(oPop3.MessageCount)
				If Not oPop3.IsError Then

					oSMIME.Message = oMsg
					If oSMIME.Encrypted Then
						labelEncrypted.Text = "Yes"
						' If this dialog is cancelled, the stored private certificate values are
						' used as they are: those picked earlier for signing, or still empty.
						Dim frmInputCert As New InputCert(True)
						If frmInputCert.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
							Me.privateCertStoreName = frmInputCert.StoreName
							Me.privateCertStoreType = frmInputCert.StoreType
							Me.privateCertIssuedTo = frmInputCert.IssuedTo
							Me.privateCertIssuedBy = frmInputCert.IssuedBy
							Me.privateCertFriendlyName = frmInputCert.FriendlyName
							Me.privateCertPassword = frmInputCert.Password
						End If

						oSMIME.SelectSenderCert(privateCertStoreName, privateCertStoreType, privateCertIssuedTo, privateCertIssuedBy, privateCertFriendlyName, privateCertPassword)

						oSMIME.Decrypt()
						' Disconnect here because the return skips the disconnect at the end of
						' the method.
						If oSMIME.SMIMEError <> 0 Or oSMIME.SMIMESpecificError <> 0 Then
							oPop3.Disconnect()
							DisplayError(oSMIME) : Return
						End If
					Else
						labelEncrypted.Text = "No"
					End If

					' Signed is checked on the message as it stands after any decryption. A failed
					' verify shows the error but does not return, so the message is still
					' displayed.
					If oSMIME.Signed Then
						oSMIME.Verify()

						If oSMIME.SMIMEError <> 0 Or oSMIME.SMIMESpecificError <> 0 Then
							labelSignature.Text = "Invalid"
							DisplayError(oSMIME)
						Else
							labelSignature.Text = "Valid"
						End If
					Else
						labelSignature.Text = "None"
					End If

					' Read back from the SMIME object, which holds the decrypted message when
					' decryption ran.
					oMsg = oSMIME.Message
					textBoxPOP3From.Text = oMsg.FromAddr
					textBoxPOP3To.Text = oMsg.ToAddr
					textBoxPOP3Subject.Text = oMsg.Subject
					textBoxPOP3Body.Text = oMsg.BodyText
				Else
					DisplayMailerError(oPop3)
				End If
			Else
				Windows.Forms.MessageBox.Show("Mailbox is empty", "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
			End If

			oPop3.Disconnect()
		Else
			DisplayMailerError(oPop3)
		End If
	End Sub

	Private Sub checkBoxUseSMTPAuth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkBoxUseSMTPAuth.Click
		If checkBoxUseSMTPAuth.Checked Then
			textBoxSMTPUserName.Enabled = True
			textBoxSMTPPassword.Enabled = True
		Else
			textBoxSMTPUserName.Enabled = False
			textBoxSMTPPassword.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Checking the box opens the certificate dialog at once; cancelling unchecks it, which raises
	''' CheckedChanged again, but the handler does nothing when the box is clear. Unchecking never
	''' clears the stored values.
	''' </summary>
	Private Sub checkBoxSign_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkBoxSign.CheckedChanged
		If checkBoxSign.Checked Then
			Dim frmInputCert As New InputCert(True)
			If frmInputCert.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				Me.privateCertStoreName = frmInputCert.StoreName
				Me.privateCertStoreType = frmInputCert.StoreType
				Me.privateCertIssuedTo = frmInputCert.IssuedTo
				Me.privateCertIssuedBy = frmInputCert.IssuedBy
				Me.privateCertFriendlyName = frmInputCert.FriendlyName
				Me.privateCertPassword = frmInputCert.Password
			Else
				checkBoxSign.Checked = False
			End If
		End If
	End Sub

	''' <summary>
	''' Same pattern as the sign box, filling the recipient certificate fields from a dialog opened
	''' with False, which asks for no password.
	''' </summary>
	Private Sub checkBoxEncrypt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkBoxEncrypt.CheckedChanged
		If checkBoxEncrypt.Checked Then
			Dim frmInputCert As New InputCert(False)
			If frmInputCert.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				Me.publicCertStoreName = frmInputCert.StoreName
				Me.publicCertStoreType = frmInputCert.StoreType
				Me.publicCertIssuedTo = frmInputCert.IssuedTo
				Me.publicCertIssuedBy = frmInputCert.IssuedBy
				Me.publicCertFriendlyName = frmInputCert.FriendlyName
			Else
				checkBoxEncrypt.Checked = False
			End If
		End If
	End Sub

End Class
End Namespace
