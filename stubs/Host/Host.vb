' Stands in for the browser plug-in's host: it starts Furufroog, draws the screen, and takes one
' command a line from standard input ("click N" clicks the element on line N of the last screen,
' "wait MS" lets MS milliseconds pass), drawing the screen again after each.
Module Host
    Sub Main()
        Plugin.Start(New Furufroog.App)
        Dim Screen As List(Of System.Windows.UIElement) = Plugin.Draw(Console.Out)
        Dim Command As String = Console.ReadLine()
        Do While Command IsNot Nothing
            Dim Words As String() = Command.Split(" "c, StringSplitOptions.RemoveEmptyEntries)
            If Words.Length = 2 AndAlso Words(0) = "click" Then Plugin.Click(Screen(CInt(Words(1))))
            If Words.Length = 2 AndAlso Words(0) = "wait" Then Plugin.Wait(CDbl(Words(1)))
            Console.WriteLine()
            Screen = Plugin.Draw(Console.Out)
            Command = Console.ReadLine()
        Loop
        Plugin.Quit()
    End Sub
End Module
