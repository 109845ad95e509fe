''' <summary>
''' Shows a text file one line at a time in message boxes, with the path taken from the command
''' line. Main cleans the argument into the shared Argument field, then shows console help or, for a
''' .txt path, calls the reader, which relies on Argument being set first.
''' </summary>
Module Module1

    Sub Main()
        ' Strips double quotes so a dragged path with spaces opens correctly.
        Argument = Replace(Command(), """", "") & ""
        If Argument = "" Then
            HelpMsg()
        ElseIf Argument.EndsWith(".txt", StringComparison.OrdinalIgnoreCase) Then
            FlashCardIt()
        Else
            Console.WriteLine("Error: Program can only read text files.")
            Console.WriteLine("")
            HelpMsg()
        End If
    End Sub

    Dim Argument As String 'contains the file arguement

    Sub HelpMsg()
        'because there's no GUI
        Console.WriteLine("FlashCardInator v1.0  by Jordan Smith")
        Console.WriteLine("http://flashcards.example")
        Console.WriteLine("")
        Console.WriteLine("Simply drag a text file onto the executable.")
        Console.WriteLine("")
        Console.WriteLine("The program will show one line of the text file at a time")
        Console.WriteLine("")
        Console.WriteLine("Format the file like so:")
        Console.WriteLine("    What is 1 + 1")
        Console.WriteLine("    2")
        Console.WriteLine("    What comes after A")
        Console.WriteLine("    B")
        Console.WriteLine("")
        Console.WriteLine("")
        Console.WriteLine("")
        Console.WriteLine("press any key")
        Console.ReadKey()
    End Sub

    Sub FlashCardIt()
        Dim FileReader As System.IO.StreamReader
        FileReader = System.IO.File.OpenText(Argument)
        ' Peek gives -1 at end of file, so an empty file shows nothing; each blocking box is one
        ' card.
        Do While FileReader.Peek <> -1
            MsgBox(FileReader.ReadLine)
        Loop
        FileReader.Close()
    End Sub

    Sub ErrorMsg()
        MsgBox("Use a text file.")
    End Sub

End Module
