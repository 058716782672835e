''' <summary>
''' Moves the form to the screen's top-left corner once it is shown.
''' </summary>
Public Class Form95
    Private Sub Form95_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.StartPosition = FormStartPosition.Manual
        Me.DesktopLocation = New Point(0, 0)
    End Sub
End Class
