' Stand-in for the mail client that StartProfileConfiguration starts, which is not rebuilt here.
' It prints the command line it got and appends it to outlook.log in its current folder.
Module Program

    Sub Main(ByVal args As String())
        Dim line As String = String.Join(" ", args)
        Console.WriteLine(line)
        IO.File.AppendAllText("outlook.log", line & Environment.NewLine)
    End Sub

End Module
