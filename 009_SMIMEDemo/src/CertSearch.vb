Imports MailBee
Imports MailBee.Security

Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

Partial Public Class CertSearch
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds every certificate found or loaded. The private-key filter is applied only when rows
    ''' are displayed.
    ''' </summary>
    Private _searchResults As New CertificateCollection()
    Private _resultCertificates As New CertificateCollection()

    ''' <summary>
    ''' Filled only by the OK button. It stays empty when the dialog is cancelled.
    ''' </summary>
    Public ReadOnly Property ResultCertificates() As CertificateCollection
        Get
            Return _resultCertificates
        End Get
    End Property

#Region " Code "
    '	Summary for CertSearch.
    Public Sub New(ByVal signCert As Boolean)
        '
        'Required for Windows Form Designer support
        '
        InitializeComponent()

        ' Setting SelectedIndex and Checked here fires their change handlers. No search happens
        ' yet, because radioButtonFindInStore is still unchecked until Load.
        If signCert Then
            ' search for certificate suitable for signing - i.e. having private key
            Me.comboBoxStoreName.SelectedIndex = 0
            Me.Text = "Select a certificate for signing the message"
            ' Hide certificates without private key, as private key is required for signing
            Me.checkBoxHideCertWithoutPrivateKey.Visible = True
            Me.checkBoxHideCertWithoutPrivateKey.Checked = True
            Me.radioButtonSelectFromFile.Text = "Select certificate from PFX file (with private key)"
            Me.radioButtonFindInStore.Text = "Find certificate in the system certificate store"
            ' Signing needs a private key, and of the offered types only .pfx carries one.
            Me.openCertFileDialog.Filter = "Personal Information Exchange (*.pfx)|*.pfx"
            Me.groupBoxCertsFound.Text = "The below are certificates found. Select your private certificate."
            Me.listViewSearchResult.Height = 96
            Me.listViewSearchResult.MultiSelect = False
        Else
            ' Index 1 is "Other People", which maps to the "AddressBook" store. This depends on
            ' the item order set in the designer.
            Me.comboBoxStoreName.SelectedIndex = 1
            ' "Hide certificates without private key" option is not shown
            Me.Text = "Select certificates for encrypting the message"
            Me.checkBoxHideCertWithoutPrivateKey.Visible = False
            Me.checkBoxHideCertWithoutPrivateKey.Checked = False
            Me.radioButtonSelectFromFile.Text = "Select certificates from file"
            Me.radioButtonFindInStore.Text = "Find certificates in the system certificate store"
            Me.openCertFileDialog.Filter = "Security Certificate (*.cer)|*.cer|PKCS #7 Certificates (*.p7b)|*.p7b|Personal Information Exchange (*.pfx)|*.pfx"
            Me.groupBoxCertsFound.Text = "The below are certificates found. Select certificates of all the recipients."
            ' With the checkbox hidden, the list grows into its space.
            Me.listViewSearchResult.Height = 120
            Me.listViewSearchResult.MultiSelect = True
        End If

    End Sub



#Region "Form Events"


    Private Sub CertSearch_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' check the "Find certificate..." radio button
        Me.radioButtonFindInStore.Checked = True
        ' At load neither radio button was checked yet, so checking this one does not change
        ' radioButtonSelectFromFile and its handler would not fire. This call sets the enabled
        ' controls and runs the first store search.
        Me.radioButtonSelectFromFile_CheckedChanged(sender, e)
    End Sub


    Private Sub buttonSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonSearch.Click
        ' invalidate previously selected certificate

        Me.buttonOk.Enabled = False
        Me.SearchInSystemStore()
    End Sub

    Private Sub SearchInSystemStore()
        ' Personal certificates for eMail usage are stored in the Personal store : "MY"
        Dim storeName As String = String.Empty

        ' Case labels must match the combo item texts exactly. Any other text leaves storeName
        ' empty.
        Select Case Me.comboBoxStoreName.Text
            Case "Personal"
                storeName = "MY"

            Case "Other People"
                ' AddressBook store query may return a lot of certificates here depending on user (+ on system configuration). More precise search criteria required to narrow the search here.
                storeName = "AddressBook"

            Case "Intermediate Certification Authorities"
                storeName = "CA"

            Case "Trusted Root Certification Authorities"
                storeName = "Root"
        End Select
        Try
            ' Only MailBeeException is caught. Other exceptions propagate to the caller of the
            ' handler.
            Dim store As CertificateStore = New CertificateStore(storeName, CertStoreType.System, Nothing)
            Me._searchResults = store.FindCertificates(Me.textBoxSearch.Text, CertificateFields.All)

            ' update output results control
            Me.UpdateOutputResults()

        Catch exc As MailBeeException
            MessageBox.Show(exc.Message, "Error")
        End Try


    End Sub

    ''' <summary>
    ''' Click runs before the form closes with the button's DialogResult.OK, so the collection is
    ''' filled by the time ShowDialog returns.
    ''' </summary>
    Private Sub buttonOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonOk.Click
        If Not (listViewSearchResult.SelectedItems Is Nothing) And listViewSearchResult.SelectedItems.Count > 0 Then
            ' Clearing first makes ResultCertificates hold only the rows selected at this OK
            ' click.
            Me._resultCertificates.Clear()
            For Each item As ListViewItem In listViewSearchResult.SelectedItems
                ' Each row's Tag holds the certificate it was built from in UpdateOutputResults.
                For Each cert As Certificate In Me._searchResults
                    ' compare the certificate with the one the ListView item was built from
                    If cert Is item.Tag Then
                        Me._resultCertificates.Add(cert)
                    End If
                Next
            Next
        End If
    End Sub

    Private Sub listViewSearchResult_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listViewSearchResult.SelectedIndexChanged
        ' select an item in the output result's ListView control - select certificate
        Me.buttonOk.Enabled = True
    End Sub

    ''' <summary>
    ''' This radio button and radioButtonFindInStore share one group
    ''' box, so switching either flips that button and this runs on every switch. It then
    ''' re-searches the store when store mode is on.
    ''' </summary>
    Private Sub radioButtonSelectFromFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radioButtonSelectFromFile.CheckedChanged
        ' event fired when radioButtonSelectFromFile checked/unchecked
        Me.EnableFormControls(Me.radioButtonSelectFromFile.Checked)
        Me.comboBoxStoreName_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub EnableFormControls(ByVal enabled As Boolean)
        ' enable or disable the 'open file button' and its label

        Me.labelOpenFile.Enabled = enabled
        Me.buttonOpenFileDialog.Enabled = enabled

        ' and the opposite for the group of controls needed for search in certificates store
        Me.labelCertStoreName.Enabled = Not enabled
        Me.comboBoxStoreName.Enabled = Not enabled
        Me.labelSearchCondition.Enabled = Not enabled
        Me.textBoxSearch.Enabled = Not enabled
        Me.buttonSearch.Enabled = Not enabled

        ' Entering store mode clears the file path. The list is cleared in both modes.
        If Not enabled Then
            Me.textBoxCertFile.Text = String.Empty
        End If

        Me.listViewSearchResult.Items.Clear()
    End Sub

    Private Sub UpdateOutputResults()
        Me.listViewSearchResult.Items.Clear()

        For Each cert As Certificate In Me._searchResults

            ' The column order here must match the headers.
            Dim listString As String() = {cert.IssuedTo, cert.IssuedBy, cert.EmailAddress, IIf(cert.HasPrivateKey, "Yes", "No")}

            Dim item As New ListViewItem(listString)
            item.Tag = cert

            ' Add an item to the listview control if HideCertWithoutPrivateKey checkbox is not checked or listView item is certificate with private key
            If Not Me.checkBoxHideCertWithoutPrivateKey.Checked Or cert.HasPrivateKey Then
                Me.listViewSearchResult.Items.Add(item)
            End If
        Next

        ' No certificates matching the criterion found
        If Me.listViewSearchResult.Items.Count = 0 Then
            MessageBox.Show("No certificates matching the specified criteria found in Me store. " & Console.Out.NewLine & Console.Out.NewLine & """String to search"" is used to reduce the number of Returned " & Console.Out.NewLine & "certificates to those containing ""String to search"" substring in their " & Console.Out.NewLine & "Name, Subject, Issuer, SerialNumber, PublicKey, or EmailAddress fields. " & Console.Out.NewLine & Console.Out.NewLine & "If ""String to search"" is empty, all the certificates in the given " & Console.Out.NewLine & "store are listed (unless ""Hide certificates without private key"" is on). " & Console.Out.NewLine & Console.Out.NewLine & """Hide certificates without private key"" is used to output only " & Console.Out.NewLine & "those certificates which contain private key and thus can be used " & Console.Out.NewLine & "for signing messages. For encrypting messages, any certificate can " & Console.Out.NewLine & "be used and thus ""Hide certificates without private key"" option does not appear.")
        End If

    End Sub

    Private Sub buttonOpenFileDialog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonOpenFileDialog.Click
        ' Cancel will be returned if Cancel button was pressed
        If Me.openCertFileDialog.ShowDialog() = DialogResult.OK Then

            ' clear previously loaded certificate data 
            ' to be able to sign/encrypt messages with other certificates as all loaded certificates are validated 
            Me._searchResults.Clear()
            Me.listViewSearchResult.Items.Clear()

            Try
                ' password of the private key in a Personal Information Exchange (*.pfx) file
                Dim pfxPassword As String = Nothing
                ' Any extension other than .pfx or .p7b is loaded as Cer.
                Dim fileType As CertFileType = CertFileType.Cer
                ' Select the Certificate File Type ( Cer, p7b, pfx ) by the extension of the selected file
                Select Case Path.GetExtension(Me.openCertFileDialog.FileName).ToLower()
                    Case ".cer"
                        fileType = CertFileType.Cer
                    Case ".p7b"
                        fileType = CertFileType.P7B
                    Case ".pfx"
                        fileType = CertFileType.PFX

                        ' A .pfx needs its password before loading. Cancelling leaves both
                        ' the list and the path box empty.
                        Using pfxPasswordInput As New InputStr()
                            ' invalidate previously selected certificate, password is required
                            Me.textBoxCertFile.Text = String.Empty
                            If pfxPasswordInput.ShowDialog() = DialogResult.OK Then
                                ' get value from the modal dialog
                                pfxPassword = pfxPasswordInput.InputValue
                            Else
                                ' cancel button clicked, operation cancelled
                                Exit Sub
                            End If
                        End Using
                End Select

                ' pfxPassword stays Nothing for .cer and .p7b files.
                Dim cert As New Certificate(Me.openCertFileDialog.FileName, fileType, pfxPassword)
                Me._searchResults.Add(cert)

                Me.textBoxCertFile.Text = Me.openCertFileDialog.FileName
                Me.UpdateOutputResults()

            Catch exc As MailBeeException
                MessageBox.Show(exc.Message, "Error")

                If TypeOf (exc) Is MailBeeCertificateStoreWin32Exception Then
                    Dim win32Exception As MailBeeCertificateStoreWin32Exception = CType(exc, MailBeeCertificateStoreWin32Exception)
                    If win32Exception.NativeErrorCode = 86 Then
                        MessageBox.Show("This error often means the PFX password is incorrect.")
                    End If
                End If

                ' invalidate previously selected certificate
                Me.textBoxCertFile.Text = String.Empty
            End Try
        End If
    End Sub

    Private Sub comboBoxStoreName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboBoxStoreName.SelectedIndexChanged
        ' update search results base for further store search ( depending on store type )
        If Me.radioButtonFindInStore.Checked Then
            Me.SearchInSystemStore()
        End If
    End Sub

    ''' <summary>
    ''' In store mode the store search is repeated. In file mode the loaded certificate (its path is
    ''' shown only then) is listed again.
    ''' </summary>
    Private Sub checkBoxHideCersWithoutPrivateKey_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkBoxHideCertWithoutPrivateKey.CheckedChanged
        ' update search results base according to the 'hide certificates without private key' checkbox status
        Me.comboBoxStoreName_SelectedIndexChanged(sender, e)
        If Me.textBoxCertFile.Text.Length > 0 Then
            Me.UpdateOutputResults()
        End If
    End Sub

#End Region

#End Region
End Class
