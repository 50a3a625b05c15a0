' A plain stand-in for the Silverlight plug-in that hosts the application: it starts App, writes the
' page as text, then acts on "click NAME", "select NAME INDEX" and "slide NAME VALUE" lines.
Module Host
    Sub Main()
        Dim app As New App()
        app.Start()
        Dim page = app.RootVisual
        Console.WriteLine(page)
        Dim line = Console.ReadLine()
        Do While line IsNot Nothing
            Dim words = line.Split(" "c)
            Dim control As Object = page.FindName(words(1))
            Select Case words(0)
                Case "click" : control.PerformClick()
                Case "select" : control.SelectedIndex = CInt(words(2))
                Case "slide" : control.Value = CDbl(words(2))
            End Select
            Console.WriteLine(page)
            line = Console.ReadLine()
        Loop
    End Sub
End Module
