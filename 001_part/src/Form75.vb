''' <summary>
''' Moves the window to the desktop's top-left corner once it is first shown.
''' </summary>
Public Class Form75
    Private Sub Form75_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.StartPosition = FormStartPosition.Manual
        Me.DesktopLocation = New Point(0, 0)
    End Sub
End Class
