''' <summary>
''' Wires tb6's MouseHover event to a handler that takes no action.
''' </summary>
Public Class frmShiftJISGaiji

    Private Sub tb6_MouseHover(sender As Object, e As EventArgs) Handles tb6.MouseHover

    End Sub
End Class
