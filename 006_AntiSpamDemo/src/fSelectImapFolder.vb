Option Strict Off
Option Explicit On

''' <summary>
''' Dialog for picking an IMAP folder; the caller fills lbImapFolderList before showing it.
''' </summary>
Public Class fSelectImapFolder
#Region "Form Init"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

End Class
