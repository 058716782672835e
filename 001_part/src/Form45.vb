''' <summary>
''' Each time this form is shown, it moves to the desktop's top-left corner.
''' </summary>
Public Class Form45
    Private Sub Form45_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.StartPosition = FormStartPosition.Manual
        Me.DesktopLocation = New Point(0, 0)
    End Sub
End Class
