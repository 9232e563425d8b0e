''' <summary>
''' Fixed usage text dialog; OK button closes it returning DialogResult.OK.
''' </summary>
Public Class fHelp

    Public Sub New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
    End Sub

End Class
