''' <summary>
''' Callers set the public tbReport text; the designer leaves it empty.
''' </summary>
Public Class fErrorReport

    Public Sub New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
    End Sub

End Class
