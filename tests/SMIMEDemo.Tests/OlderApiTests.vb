Imports TestSupport
Imports Xunit

''' <summary>The jobs of the older-API program (SMIME_Demo.FormMain), with InputCert naming the certificates.</summary>
Public Class OlderApiTests
	''' <summary>
	''' Runs the certificate preparation in Kit before each test.
	''' </summary>
	Public Sub New()
		Kit.Prepare()
	End Sub

	''' <summary>
	''' Fills the same fields as the other form's setup, but with POP3 boxes and a fixed sender.
	''' </summary>
	Private Shared Function NewForm() As SMIME_Demo.FormMain
		Dim form As New SMIME_Demo.FormMain()
		form.Show()
		SetText(form, "textBoxSMTPServer", "localhost")
		Ui.Find(Of CheckBox)(form, "checkBoxUseSMTPAuth").Checked = True
		SetText(form, "textBoxSMTPUserName", "user8@security.test")
		SetText(form, "textBoxSMTPPassword", "secret")
		SetText(form, "textBoxSMTPFrom", "user8@security.test")
		SetText(form, "textBoxSMTPTo", "user9@security.test")
		SetText(form, "textBoxSMTPSubject", "Older API")
		SetText(form, "textBoxSMTPBody", "Hello again")
		SetText(form, "textBoxPOP3Server", "localhost")
		SetText(form, "textBoxPOP3UserName", "user9@security.test")
		SetText(form, "textBoxPOP3Password", "secret")
		Return form
	End Function

	''' <summary>Answers the next InputCert: store name, type (0 system, 2 PFX file), issued to, password.</summary>
	Private Shared Sub InputCert(store As String, type As Integer, issuedTo As String, password As String)
		' Registered before the action that shows InputCert, because ShowDialog blocks that action
		' until the dialog closes.
		OnDialog(Of SMIME_Demo.InputCert)(Sub(dialog)
			SetText(dialog, "textBoxStoreName", store)
			Ui.Find(Of ComboBox)(dialog, "comboBoxStoreType").SelectedIndex = type
			SetText(dialog, "textBoxIssuedTo", issuedTo)
			SetText(dialog, "textBoxPasw", password)
			Click(dialog, "buttonOk")
		End Sub)
	End Sub

	<Fact>
	Public Sub SignsEncryptsSendsThenDecryptsAndVerifiesOverPop3()
		Ui.Run(Sub()
			ClearMailbox("user9")
			Dim form As SMIME_Demo.FormMain = NewForm()
			' Each InputCert answers the dialog that the next tick opens: signing with user8 from
			' MY, encryption with user9 from AddressBook.
			InputCert("MY", 0, "user8", "")
			Ui.Find(Of CheckBox)(form, "checkBoxSign").Checked = True
			InputCert("AddressBook", 0, "user9", "")
			Ui.Find(Of CheckBox)(form, "checkBoxEncrypt").Checked = True
			Click(form, "buttonSend")
			' Checked right after the click, so the send is expected to be finished when
			' PerformClick returns.
			Assert.Equal({"The message was sent successfully"}, Ui.Messages)
			Dim check As String = OpensslVerify(Delivered("user9"), True)
			Assert.Contains("Verification successful", check)

			' Decryption uses user9's PFX file, with an empty issued-to name.
			InputCert(Certs & "/user9.pfx", 2, "", "secret")
			Click(form, "buttonGetLastEmail")
			' The single message is the one from the send, so the fetch must add none.
			Assert.Equal(1, Ui.Messages.Count)
			Assert.Equal("Yes", Ui.Find(Of Label)(form, "labelEncrypted").Text)
			Assert.Equal("Valid", Ui.Find(Of Label)(form, "labelSignature").Text)
			Assert.Equal("user8@security.test", Ui.Find(Of TextBox)(form, "textBoxPOP3From").Text)
			Assert.Equal("Older API", Ui.Find(Of TextBox)(form, "textBoxPOP3Subject").Text)
			Assert.Equal("Hello again", Ui.Find(Of TextBox)(form, "textBoxPOP3Body").Text.TrimEnd())
		End Sub)
	End Sub

	<Fact>
	Public Sub AWrongPfxPasswordStopsSigningWithItsErrorText()
		Ui.Run(Sub()
			Dim form As SMIME_Demo.FormMain = NewForm()
			InputCert(Certs & "/user8.pfx", 2, "user8", "wrong")
			Ui.Find(Of CheckBox)(form, "checkBoxSign").Checked = True
			Click(form, "buttonSend")
			' The whole error text, codes included, must match exactly.
			Assert.Equal({"The wrong password was specified to access the PFX certificate's storage. SMIMEError = 46, SMIMESpecificError = 86"}, Ui.Messages)
		End Sub)
	End Sub

	<Fact>
	Public Sub AnOpaqueSignedMessageIsVerifiedAndItsContentShown()
		Ui.Run(Sub()
			Dim form As SMIME_Demo.FormMain = NewForm()
			Assert.Contains("Verification successful", DropOpaqueSigned("s/x/x/"))
			Click(form, "buttonGetLastEmail")
			Assert.Equal("Valid", Ui.Find(Of Label)(form, "labelSignature").Text)
			Assert.Equal("Hello opaque", Ui.Find(Of TextBox)(form, "textBoxPOP3Body").Text.TrimEnd())
			Assert.Contains("Verification failure", DropOpaqueSigned("s/opaque/opaquf/"))
			Click(form, "buttonGetLastEmail")
			' This program reports a broken signature as "Invalid" and shows an error box, where
			' FormMain shows "MessageTampered".
			Assert.Equal("Invalid", Ui.Find(Of Label)(form, "labelSignature").Text)
			Assert.Equal({"The message has incorrect digital signature. SMIMEError = 41, SMIMESpecificError = 1"}, Ui.Messages)
		End Sub)
	End Sub

	<Fact>
	Public Sub AnEmptyMailboxSaysSo()
		Ui.Run(Sub()
			ClearMailbox("user9")
			Click(NewForm(), "buttonGetLastEmail")
			' This program's text has no final period.
			Assert.Equal({"Mailbox is empty"}, Ui.Messages)
		End Sub)
	End Sub
End Class
