' Stand-in for SKSqRt.exe, the maker's software keyboard, which is not to be had. It is only the
' window that FormMain starts, looks for and closes: titled "SoftwareKeyboard", opened at the
' "left,top" of its argument. It has no keys.
Module SKSqRt
    Sub Main(args As String())
        Dim f As New Form With {.Text = "SoftwareKeyboard", .StartPosition = FormStartPosition.Manual}
        If args.Length > 0 Then
            Dim p() As String = args(0).Split(","c)
            f.Location = New Point(CInt(p(0)), CInt(p(1)))
        End If
        Application.Run(f)
    End Sub
End Module
