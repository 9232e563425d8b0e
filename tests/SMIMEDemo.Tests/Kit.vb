Imports System.Diagnostics
Imports System.IO
Imports TestSupport
Imports Xunit

''' <summary>What the tests of the three S/MIME programs share: certificates, mailboxes, dialogs.</summary>
Public Module Kit
	Public Const Certs As String = "/tmp/smime-certs"
	Const Boxes As String = "/var/mail/security.test/"

	''' <summary>Makes the test certificates once and puts them in Mono's stores of the user.</summary>
	Public Sub Prepare()
		TrialKey.Ensure()
		Assert.Equal("", Shell("bash makecerts.sh " & Certs & " && echo -n"))
	End Sub

	Public Function Shell(command As String) As String
		Dim p As Process = Process.Start(New ProcessStartInfo("bash", "-c '" & command & "'") With {
			.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
		Dim output As String = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
		p.WaitForExit()
		Return output
	End Function

	Public Sub ClearMailbox(user As String)
		For Each f As String In Directory.GetFiles(Boxes & user & "/Maildir", "*", SearchOption.AllDirectories)
			If f.Contains("/new/") OrElse f.Contains("/cur/") Then File.Delete(f)
		Next
	End Sub

	''' <summary>Waits for the one message delivered to the mailbox and returns its file.</summary>
	Public Function Delivered(user As String) As String
		Dim box As String = Boxes & user & "/Maildir/new"
		Ui.WaitUntil(Function() Directory.Exists(box) AndAlso Directory.GetFiles(box).Length > 0, 30)
		Return Directory.GetFiles(box)(0)
	End Function

	''' <summary>openssl's view of a delivered message: decrypted with user9's key if needed, then verified.</summary>
	Public Function OpensslVerify(file As String, encrypted As Boolean) As String
		Dim input As String = If(encrypted, "openssl smime -decrypt -in " & file & " -recip " & Certs & "/user9.pem -inkey " & Certs & "/user9.key | ", "cat " & file & " | ")
		Return Shell(input & "openssl smime -verify -CAfile " & Certs & "/ca.pem")
	End Function

	''' <summary>Puts into user9's mailbox a message openssl signs in opaque form, sed run on its signed data; gives openssl's check.</summary>
	Public Function DropOpaqueSigned(sed As String) As String
		ClearMailbox("user9")
		Dim file As String = Boxes & "user9/Maildir/tmp/opaque"
		Shell("(printf ""From: user8@security.test\nTo: user9@security.test\nSubject: Opaque\nContent-Type: application/pkcs7-mime; smime-type=signed-data; name=smime.p7m\nContent-Transfer-Encoding: base64\n\n""; echo Hello opaque | openssl smime -sign -nodetach -text -signer " & Certs & "/user8.pem -inkey " & Certs & "/user8.key -outform DER | sed " & sed & " | base64) > " & file)
		Dim check As String = OpensslVerify(file, False)
		IO.File.Move(file, Boxes & "user9/Maildir/new/opaque." & Date.Now.Ticks)
		Return check
	End Function

	''' <summary>Runs the action on the next dialog of type T once it shows (ShowDialog blocks the caller).</summary>
	Public Sub OnDialog(Of T As Form)(action As Action(Of T))
		Dim timer As New Timer With {.Interval = 50}
		AddHandler timer.Tick, Sub()
			Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
			If dialog IsNot Nothing Then
				timer.Dispose()
				action(dialog)
			End If
		End Sub
		timer.Start()
	End Sub

	Public Sub SetText(form As Object, name As String, text As String)
		Ui.Find(Of Control)(form, name).Text = text
	End Sub

	Public Sub Click(form As Object, name As String)
		Ui.Find(Of Button)(form, name).PerformClick()
	End Sub

	Public Sub WaitFor(text As String)
		Ui.WaitUntil(Function() Ui.Messages.Any(Function(m) m.StartsWith(text)), 60)
	End Sub
End Module
