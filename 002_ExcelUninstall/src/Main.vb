''' <summary>
''' Starts Excel through late-bound COM, unloads the add-in with a matching name, then quits Excel.
''' </summary>
Module Main
    Sub Main()
        Try
            Console.WriteLine("Удаление плагина...")
            Dim xlApp As Object
            Dim objAddIn As Object
            xlApp = CreateObject("Excel.Application")
            ' Excel's Addins collection is 1-based, so the loop runs from 1 to Count inclusive.
            For i = 1 To xlApp.Addins.Count
                objAddIn = xlApp.Addins.item(i)
                If (objAddIn.Name = "DigitToWords.xll") Then
                    ' Setting Installed to False unloads the add-in and keeps Excel from loading
                    ' it at startup.
                    objAddIn.Installed = False
                End If
            Next i
            ' Quit closes the Excel instance started above.
            xlApp.Quit
            xlApp = Nothing
            Console.WriteLine("Удаление завершено.")
        Catch ex As Exception
            Console.WriteLine("Ошибка установки плагина: " & ex.Message)
        End Try
        Console.WriteLine("Нажмите любую клавишу.")
        Console.ReadKey()
    End Sub
End Module
