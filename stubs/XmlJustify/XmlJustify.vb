' Stands in for the host application's XmlJustify.exe, which is not to be had here. It records the
' action file that it was given in XmlJustify.log in the folder it was started from, and exits with
' 1 when that action file does not exist, else 0.
Module XmlJustify

    Function Main(ByVal args As String()) As Integer
        Dim actionFile As String = ""
        For Each arg As String In args
            If arg.StartsWith("/actionfile:", StringComparison.OrdinalIgnoreCase) Then actionFile = arg.Substring(12)
        Next
        IO.File.AppendAllText("XmlJustify.log", "/actionfile:" & actionFile & vbLf)
        Return If(IO.File.Exists(actionFile), 0, 1)
    End Function

End Module
