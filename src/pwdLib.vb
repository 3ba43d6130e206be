''' <summary>
''' Returns a stored password for one exact user string, and Nothing for any other user.
''' </summary>
Module pwdLib
    Public Function getPwd(ByVal usr As String)

        If usr = "user@mail.example" Then
            Return "PASSWORD_PLACEHOLDER"
        Else
            Return Nothing
        End If
    End Function

End Module
