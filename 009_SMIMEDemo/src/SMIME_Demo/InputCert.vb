' Dialog form that gathers certificate store details and, for private certificates, a password,
' exposing each entry as a read-only property for the caller to read afterwards.
Namespace SMIME_Demo
Public Class InputCert

	Public ReadOnly Property StoreName() As String
		Get
			Return textBoxStoreName.Text
		End Get
	End Property

	Public ReadOnly Property StoreType() As Integer
		Get
			' Returns the zero-based list position, not a parsed value, so callers depend on the
			' combo box item order.
			Return comboBoxStoreType.SelectedIndex
		End Get
	End Property

	Public ReadOnly Property IssuedTo() As String
		Get
			Return textBoxIssuedTo.Text
		End Get
	End Property

	Public ReadOnly Property IssuedBy() As String
		Get
			Return textBoxIssuedBy.Text
		End Get
	End Property

	Public ReadOnly Property FriendlyName() As String
		Get
			Return textBoxFriendlyName.Text
		End Get
	End Property

	Public ReadOnly Property Password() As String
		Get
			Return textBoxPasw.Text
		End Get
	End Property

	Public Sub New( _
		ByVal isPrivate As Boolean _
	)
		InitializeComponent()

		' Public certificates need no password, so that box is disabled.
		If Not isPrivate Then
			textBoxPasw.Enabled = False
			Me.Text = "Input Public Certificate"
		Else
			Me.Text = "Input Private Certificate"
		End If
	End Sub

	Private Sub InputCert_Load( _
		ByVal sender As System.Object, _
		ByVal e As System.EventArgs _
	) Handles MyBase.Load
		' Select registry as default
		comboBoxStoreType.SelectedIndex = 0
	End Sub

End Class
End Namespace
