''' <summary>
''' Once shown, moves the form to the desktop's top-left corner.
''' </summary>
Public Class Form19

    Private Sub Form19_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Me.StartPosition = FormStartPosition.Manual
        Me.DesktopLocation = New Point(0, 0)

    End Sub
End Class
