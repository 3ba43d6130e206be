''' <summary>
''' A form that other code can show and bring to the front, or hide.
''' </summary>
Public Class hauptFrm

    Public Sub specialShow()
        Me.Show()
        Me.BringToFront()
    End Sub

    Public Sub specialHide()
        Me.Hide()
    End Sub
End Class
