' Holds one address record: its email text, the last AddressStatus assigned to it and when that
' status was set, each readable and writable through a property backed by a private field.
Imports System.Data.SqlClient

Friend Class AddressInfo

	Public Sub New(email As String, lastStatus As AddressStatus, lastUpdatedAt As DateTime)
		_email = email
		_lastStatus = lastStatus
		_lastUpdatedAt = lastUpdatedAt
	End Sub

	Public Property Email As String
		Get
			Return _email
		End Get
		Set
			_email = Value
		End Set
	End Property

	Public Property LastStatus As AddressStatus
		Get
			Return _lastStatus
		End Get
		Set
			_lastStatus = Value
		End Set
	End Property

	Public Property LastUpdatedAt As DateTime
		Get
			Return _lastUpdatedAt
		End Get
		Set
			_lastUpdatedAt = Value
		End Set
	End Property

#Region "Private"

	Private _email As String
	Private _lastStatus As AddressStatus
	Private _lastUpdatedAt As DateTime

#End Region 'Private

End Class
