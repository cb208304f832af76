Module Main
    Sub Main()
        Try
            Console.WriteLine("Удаление плагина...")
            Dim objXLL As Object
            Dim objAddIn As Object
            objXLL = CreateObject("Excel.Application")
            ' Excel's Addins collection is 1-based, so the loop runs from 1 to Count.
            For i = 1 To objXLL.Addins.Count
                objAddIn = objXLL.Addins.item(i)
                If (objAddIn.Name = "DigitToWords.xll") Then
                    objAddIn.Installed = False
                End If
            Next i
            ' Quit closes the hidden Excel instance that CreateObject started above.
            objXLL.Quit
            objXLL = Nothing
            Console.WriteLine("Удаление завершено.")
        Catch ex As Exception
            Console.WriteLine("Ошибка установки плагина: " & ex.Message)
        End Try
        Console.WriteLine("Нажмите любую клавишу.")
        Console.ReadKey()
    End Sub
End Module
