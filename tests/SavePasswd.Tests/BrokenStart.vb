''' <summary>
''' The start on broken data ends the whole process ("End"), so it runs as a child process of
''' JobTests.Start_EntriesWithoutStartupPasswordRowEndTheProgram: each message box text is written
''' to standard output before it is answered, and "list shown" if Load returns.
''' </summary>
Module BrokenStart

    Sub Main()
        Console.OutputEncoding = Text.Encoding.UTF8
        Ui.Run(Sub(ui)
                   ui.OnDialog(Of Form)(Sub(f)
                                            Console.WriteLine(Ui.MessageText(f))
                                            Ui.Click(f, DialogResult.OK)
                                        End Sub)
                   ui.Start()
                   Console.WriteLine("list shown")
               End Sub, shipped:=False)
    End Sub

End Module
