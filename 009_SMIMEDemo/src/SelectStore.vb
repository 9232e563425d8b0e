' Lets the user choose a certificate store, either one of four named system stores or a PFX file,
' and returns it through ResultStore. Changing the store combo, the radio choice or the chosen
' file refills _certs, and UpdateOutputResults then redraws the list view from it. The password
' entered while picking a PFX file is kept in _pfxPassword and reused when OK opens the store, so
' it is only set once a file has been browsed. Errors from opening stores or files are shown in
' message boxes and are not rethrown.
Imports MailBee
Imports MailBee.Security

Public Class SelectStore

	''' <summary>
	''' Holds the certificates shown in the list. A system-store search replaces it entirely, and
	''' switching to file mode or picking a new file clears it.
	''' </summary>
	Private _certs As New CertificateCollection()
	''' <summary>
	''' Stays Nothing until OK succeeds in opening a store.
	''' </summary>
	Private _store As CertificateStore = Nothing
	Private _pfxPassword As String = Nothing

	Public ReadOnly Property ResultStore() As CertificateStore
		Get
			Return _store
		End Get
	End Property

	Public Sub New()
		'
		' Required for Windows Form Designer support
		'
		InitializeComponent()

		' Changing the index raises SelectedIndexChanged, which runs the first system-store
		' search, so the list can already be filled when the dialog opens.
		comboBoxStoreName.SelectedIndex = 0
		radioButtonFindInStore.Checked = True
		EnableFormControls(radioButtonSelectFromFile.Checked)
	End Sub

	Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
		Try
			Dim searchFrom As String = String.Empty
			Dim searchType As CertStoreType = CertStoreType.System

			If radioButtonSelectFromFile.Checked Then
				searchFrom = textBoxCertFile.Text
				searchType = CertStoreType.PFXFile
			Else
				' Maps display names to system store names; a name not listed here leaves
				' searchFrom empty.
				Select Case comboBoxStoreName.Text
					Case "Personal"
						searchFrom = "MY"
					Case "Other People"
						searchFrom = "AddressBook"
					Case "Intermediate Certification Authorities"
						searchFrom = "CA"
					Case "Trusted Root Certification Authorities"
						searchFrom = "Root"
				End Select
			End If

			' buttonOk has DialogResult OK. When opening the store fails, the result is reset, so
			' the dialog does not end with OK and the caller keeps its earlier store.
			_store = New CertificateStore(searchFrom, searchType, _pfxPassword)

		Catch err As MailBeeException
			MessageBox.Show(err.Message, "Error")
			Me.DialogResult = Windows.Forms.DialogResult.None
		End Try
	End Sub

	Private Sub radioButtonSelectFromFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioButtonSelectFromFile.CheckedChanged
		EnableFormControls(radioButtonSelectFromFile.Checked)

		' In store mode the list is reloaded; in file mode it is emptied until a file is chosen.
		If radioButtonFindInStore.Checked Then
			SearchInSystemStore()
		Else
			_certs.Clear()
		End If
		UpdateOutputResults()
	End Sub

	Private Sub EnableFormControls(ByVal enabled As Boolean)
		labelOpenFile.Enabled = enabled
		buttonOpenFileDialog.Enabled = enabled
		labelCertStoreName.Enabled = Not enabled
		comboBoxStoreName.Enabled = Not enabled

		' Leaving file mode clears the chosen path so the text box does not show a file that is no
		' longer used.
		If Not enabled Then
			textBoxCertFile.Text = String.Empty
		End If
	End Sub

	Private Sub UpdateOutputResults()
		listViewSearchResult.Items.Clear()

		For Each cert As Certificate In _certs
			' New String(3) allocates four slots, one per column: subject, issuer, email and the
			' private-key flag.
			Dim subitems As String() = New String(3) {}

			subitems(0) = cert.IssuedTo
			subitems(1) = cert.IssuedBy
			subitems(2) = cert.EmailAddress
			subitems(3) = IIf(cert.HasPrivateKey, "Yes", "No")

			Dim listItem As New ListViewItem(subitems)

			listViewSearchResult.Items.Add(listItem)
		Next
	End Sub

	Private Sub buttonOpenFileDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOpenFileDialog.Click
		If openCertFileDialog.ShowDialog() = DialogResult.OK Then
			_certs.Clear()
			listViewSearchResult.Items.Clear()
			Try
				Dim certFileType As CertFileType = CertFileType.Pfx
				Using inputDlg As New InputStr()
					' The path is cleared first and set again only after the certificate loads, so
					' a cancelled password prompt or a failed load leaves it empty.
					textBoxCertFile.Text = String.Empty

					If inputDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
						_pfxPassword = inputDlg.InputValue
						Dim cert As New Certificate(openCertFileDialog.FileName, certFileType, _pfxPassword)
						_certs.Add(cert)
						textBoxCertFile.Text = openCertFileDialog.FileName
					End If
				End Using
				UpdateOutputResults()
			Catch err As MailBeeException
				MessageBox.Show(err.Message, "Error")
				If TypeOf err Is MailBeeCertificateStoreWin32Exception Then
					Dim win32Ex As MailBeeCertificateStoreWin32Exception = CType(err, MailBeeCertificateStoreWin32Exception)
					' Native error code 86 gets an extra hint about the password, in addition to
					' the library's own message.
					If win32Ex.NativeErrorCode = 86 Then
						MessageBox.Show("This error often means the PFX password is incorrect.")
					End If
				End If
				textBoxCertFile.Text = String.Empty
			End Try
		End If
	End Sub

	Private Sub comboBoxStoreName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboBoxStoreName.SelectedIndexChanged
		SearchInSystemStore()
	End Sub

	Private Sub SearchInSystemStore()
		Dim searchFrom As String = String.Empty

		Select Case comboBoxStoreName.Text
			Case "Personal"
				searchFrom = "MY"
			Case "Other People"
				searchFrom = "AddressBook"
			Case "Intermediate Certification Authorities"
				searchFrom = "CA"
			Case "Trusted Root Certification Authorities"
				searchFrom = "Root"
		End Select

		Try
			Dim searchType As CertStoreType = CertStoreType.System
			' System stores are opened with no password, unlike the PFX store opened in
			' buttonOk_Click.
			Dim store As New CertificateStore(searchFrom, searchType, Nothing)
			_certs = store.GetAllCertificates()
			UpdateOutputResults()
		Catch err As MailBeeException
			MessageBox.Show(err.Message, "Error")
		End Try
	End Sub
End Class
