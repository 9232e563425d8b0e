Imports System.Drawing
Imports System.IO
Imports TestSupport
Imports Xunit

''' <summary>The jobs of the VB program (FormMain), user8 sending to user9.</summary>
Public Class FormMainTests
	''' <summary>
	''' Runs the certificate preparation in Kit before each test, since xUnit builds a new instance
	''' per test.
	''' </summary>
	Public Sub New()
		Kit.Prepare()
	End Sub

	''' <summary>
	''' The same form sends as user8 to user9 and reads user9's mail, so one test can send a message
	''' and then fetch it. The sender is a parameter so that a test can use an address that has no
	''' certificate.
	''' </summary>
	Private Shared Function NewForm(from As String) As FormMain
		Dim form As New FormMain()
		form.Show()
		SetText(form, "textBoxSMTPServer", "localhost")
		Ui.Find(Of CheckBox)(form, "checkBoxUseSMTPAuth").Checked = True
		SetText(form, "textBoxSMTPUserName", "user8@security.test")
		SetText(form, "textBoxSMTPPassword", "secret")
		SetText(form, "textBoxSMTPFrom", from)
		SetText(form, "textBoxSMTPTo", "user9@security.test")
		SetText(form, "textBoxSMTPSubject", "S/MIME test")
		SetText(form, "textBoxSMTPBody", "Hello user9")
		SetText(form, "textBoxIncomingMailServer", "localhost")
		SetText(form, "textBoxIncomingMailUserName", "user9@security.test")
		SetText(form, "textBoxIncomingMailPassword", "secret")
		Return form
	End Function

	''' <summary>Sign and/or encrypt with the certificates found by address, and send.</summary>
	Private Shared Sub Send(form As FormMain, sign As Boolean, encrypt As Boolean)
		' Delivered returns the first file in user9's new folder, so the box is emptied first to
		' make that file this message.
		ClearMailbox("user9")
		' Ticking these boxes is what looks up the certificates and reports them, as the tests
		' below show through the messages that follow a tick.
		Ui.Find(Of CheckBox)(form, "checkBoxSign").Checked = sign
		Ui.Find(Of CheckBox)(form, "checkBoxEncrypt").Checked = encrypt
		Click(form, "buttonSend")
		WaitFor("The message was sent successfully.")
	End Sub

	Private Shared Sub GetLastEmail(form As FormMain)
		Click(form, "buttonGetLastEmail")
		' The wait also ends on a message starting with "Mailbox", so an empty mailbox does not
		' run out the 60 limit.
		Ui.WaitUntil(Function() Ui.Find(Of TextBox)(form, "textBoxIncomingMailSubject").Text <> "" OrElse Ui.Messages.Any(Function(m) m.StartsWith("Mailbox")), 60)
	End Sub

	<Fact>
	Public Sub SignsAndEncryptsWithTheStoresCertificatesAndSends()
		Ui.Run(Sub()
			Dim form As FormMain = NewForm("user8@security.test")
			Send(form, True, True)
			Assert.Contains("The message will be signed with ""user8@security.test"" certificate during sending.", Ui.Messages)
			Assert.Contains("The message will be encrypted with ""user9@security.test"" certificate(s) during sending.", Ui.Messages)
			' openssl decrypts with user9's key and verifies against the CA, a check independent
			' of the program.
			Dim check As String = OpensslVerify(Delivered("user9"), True)
			Assert.Contains("Verification successful", check)
			Assert.Contains("Hello user9", check)
		End Sub)
	End Sub

	<Fact>
	Public Sub GetsLastEmailOverPop3DecryptsWithMyAndVerifies()
		Ui.Run(Sub()
			Dim form As FormMain = NewForm("user8@security.test")
			Send(form, True, True)
			' Called only to wait until the message has been delivered before fetching it.
			Delivered("user9")
			GetLastEmail(form)
			Assert.Contains(Ui.Messages, Function(m) m.StartsWith("To decrypt a message, you may need to specify a store"))
			Assert.Equal("Yes", Ui.Find(Of Label)(form, "labelEncrypted").Text)
			Assert.Equal("Valid", Ui.Find(Of Label)(form, "labelSignature").Text)
			Assert.Equal("user8@security.test", Ui.Find(Of TextBox)(form, "textBoxIncomingMailFrom").Text)
			Assert.Equal("user9@security.test", Ui.Find(Of TextBox)(form, "textBoxIncomingMailTo").Text)
			Assert.Equal("S/MIME test", Ui.Find(Of TextBox)(form, "textBoxIncomingMailSubject").Text)
			Assert.Equal("Hello user9", Ui.Find(Of TextBox)(form, "textBoxIncomingMailBody").Text.TrimEnd())
		End Sub)
	End Sub

	<Fact>
	Public Sub GetsLastEmailOverImapDecryptingWithAPfxChosenInSelectStore()
		Ui.Run(Sub()
			Dim form As FormMain = NewForm("user8@security.test")
			Send(form, False, True)
			Delivered("user9")
			' ShowDialog blocks the click, so OnDialog is registered before the click that opens
			' SelectStore. Inside it, the password dialog handler and the queued file path are set
			' up before the file button is pressed.
			OnDialog(Of SelectStore)(Sub(ss)
				Ui.Find(Of RadioButton)(ss, "radioButtonSelectFromFile").Checked = True
				OnDialog(Of InputStr)(Sub(input)
					SetText(input, "textBoxInput", "secret")
					Click(input, "buttonOk")
				End Sub)
				Ui.Files.Enqueue(Certs & "/user9.pfx")
				Click(ss, "buttonOpenFileDialog")
				Assert.Equal("user9", Ui.Find(Of ListView)(ss, "listViewSearchResult").Items(0).Text)
				Click(ss, "buttonOk")
			End Sub)
			Click(form, "buttonDecryptUsing")
			Ui.Find(Of RadioButton)(form, "radioButtonImap").Checked = True
			' The count is taken before the fetch and must be unchanged after it, so reading over
			' IMAP with a chosen PFX shows no store hint, unlike the POP3 test.
			Dim shown As Integer = Ui.Messages.Count
			GetLastEmail(form)
			Assert.Equal(shown, Ui.Messages.Count)
			Assert.Equal("Yes", Ui.Find(Of Label)(form, "labelEncrypted").Text)
			' The message was encrypted only, not signed.
			Assert.Equal("None", Ui.Find(Of Label)(form, "labelSignature").Text)
			Assert.Equal("Hello user9", Ui.Find(Of TextBox)(form, "textBoxIncomingMailBody").Text.TrimEnd())
		End Sub)
	End Sub

	<Fact>
	Public Sub ATamperedSignedMessageShowsItsFlagsInRed()
		Ui.Run(Sub()
			Dim form As FormMain = NewForm("user8@security.test")
			Send(form, True, False)
			Dim file As String = Delivered("user9")
			' The message is signed but not encrypted, so its body is plain text in the file;
			' editing it after delivery breaks the signature.
			IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("Hello user9", "Hello user0"))
			GetLastEmail(form)
			Assert.Equal("No", Ui.Find(Of Label)(form, "labelEncrypted").Text)
			Assert.Equal("MessageTampered", Ui.Find(Of Label)(form, "labelSignature").Text)
			Assert.Equal(Color.Red, Ui.Find(Of Label)(form, "labelSignature").ForeColor)
		End Sub)
	End Sub

	<Fact>
	Public Sub AnOpaqueSignedMessageIsVerifiedAndItsContentShown()
		Ui.Run(Sub()
			Dim form As FormMain = NewForm("user8@security.test")
			' The sed script "s/x/x/" changes nothing, so the data verifies. The second call
			' alters "opaque" inside the signed data, so verification fails. DropOpaqueSigned
			' clears the box each time, so every fetch gets that one message.
			Assert.Contains("Verification successful", DropOpaqueSigned("s/x/x/"))
			GetLastEmail(form)
			Assert.Equal("Valid", Ui.Find(Of Label)(form, "labelSignature").Text)
			Assert.Equal("Hello opaque", Ui.Find(Of TextBox)(form, "textBoxIncomingMailBody").Text.TrimEnd())
			Assert.Contains("Verification failure", DropOpaqueSigned("s/opaque/opaquf/"))
			GetLastEmail(form)
			Assert.Equal("MessageTampered", Ui.Find(Of Label)(form, "labelSignature").Text)
		End Sub)
	End Sub

	<Fact>
	Public Sub AnEmptyFileBoxInSelectStoreShowsTheError()
		Ui.Run(Sub()
			Dim form As FormMain = NewForm("user8@security.test")
			OnDialog(Of SelectStore)(Sub(ss)
				Ui.Find(Of RadioButton)(ss, "radioButtonSelectFromFile").Checked = True
				' OK is pressed with the file box left empty.
				Click(ss, "buttonOk")
			End Sub)
			Click(form, "buttonDecryptUsing")
			Assert.Contains(Ui.Messages, Function(m) m.StartsWith("The PFX file could not be opened"))
		End Sub)
	End Sub

	<Fact>
	Public Sub ManualSelectionLoadsAPfxAfterAWrongPasswordHint()
		Ui.Run(Sub()
			Dim form As FormMain = NewForm("user8@security.test")
			Ui.Find(Of CheckBox)(form, "checkBoxManualCertSelect").Checked = True
			OnDialog(Of CertSearch)(Sub(cs)
				Dim list As ListView = Ui.Find(Of ListView)(cs, "listViewSearchResult")
				Assert.Contains(list.Items.Cast(Of ListViewItem)(), Function(i) i.SubItems(2).Text = "user8@security.test" AndAlso i.SubItems(3).Text = "Yes")
				Ui.Find(Of RadioButton)(cs, "radioButtonSelectFromFile").Checked = True
				' The wrong password is tried first, then the right one. Each attempt registers
				' its password dialog and queues the file before pressing the button; p gives the
				' lambda its own copy of the value.
				For Each password As String In {"wrong", "secret"}
					Dim p As String = password
					OnDialog(Of InputStr)(Sub(input)
						SetText(input, "textBoxInput", p)
						Click(input, "buttonOk")
					End Sub)
					Ui.Files.Enqueue(Certs & "/user8.pfx")
					Click(cs, "buttonOpenFileDialog")
				Next
				Assert.Contains("This error often means the PFX password is incorrect.", Ui.Messages)
				list.Items(0).Selected = True
				Click(cs, "buttonOk")
			End Sub)
			Ui.Find(Of CheckBox)(form, "checkBoxSign").Checked = True
			' Sign stays ticked because a certificate has already been chosen; compare
			' ASenderWithoutCertificateCannotSign, where the box is reverted.
			Assert.True(Ui.Find(Of CheckBox)(form, "checkBoxSign").Checked)
			Assert.Equal("The message will be signed with ""user8@security.test"" certificate during sending.", Ui.Messages.Last())
		End Sub)
	End Sub

	<Fact>
	Public Sub ManualSelectionOfOneOfTwoCertificatesOfAnAddressGivesThatOneAlone()
		Ui.Run(Sub()
			Dim form As FormMain = NewForm("user8@security.test")
			Ui.Find(Of CheckBox)(form, "checkBoxManualCertSelect").Checked = True
			OnDialog(Of CertSearch)(Sub(cs)
				' Two certificates share user8's address; the one whose item text is "user8 old"
				' is the one chosen.
				Ui.Find(Of ListView)(cs, "listViewSearchResult").Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "user8 old").Selected = True
				Click(cs, "buttonOk")
			End Sub)
			Ui.Find(Of CheckBox)(form, "checkBoxEncrypt").Checked = True
			' Encryption uses the manually chosen certificate even though the recipient is user9,
			' and the message names that certificate's address.
			Assert.Equal("The message will be encrypted with ""user8@security.test"" certificate(s) during sending.", Ui.Messages.Last())
		End Sub)
	End Sub

	<Fact>
	Public Sub ASenderWithoutCertificateCannotSign()
		Ui.Run(Sub()
			Dim form As FormMain = NewForm("user1@security.test")
			Ui.Find(Of CheckBox)(form, "checkBoxSign").Checked = True
			' Exactly one message is shown, and the Sign box is reverted below.
			Assert.Equal({"No private certificate found for the sender (user1@security.test)."}, Ui.Messages)
			Assert.False(Ui.Find(Of CheckBox)(form, "checkBoxSign").Checked)
		End Sub)
	End Sub

	<Fact>
	Public Sub AnEmptyMailboxSaysSo()
		Ui.Run(Sub()
			ClearMailbox("user9")
			Dim form As FormMain = NewForm("user8@security.test")
			GetLastEmail(form)
			' Exactly one message, and it ends with a period, unlike the older program's text.
			Assert.Equal({"Mailbox is empty."}, Ui.Messages)
		End Sub)
	End Sub
End Class
