''' <summary>
''' Moves the form to the desktop's top-left corner when it is shown.
''' </summary>
Public Class Form66

    Private Sub Form66_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.StartPosition = FormStartPosition.Manual
        Me.DesktopLocation = New Point(0, 0)
    End Sub

End Class
