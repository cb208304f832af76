Imports System.IO
Imports System.Reflection

Module Main

    Sub Main()
        Try
            Console.WriteLine("Установка плагина...")
            ' Путь к текущей папке где запущен .exe (Example) 
            Dim directoryPath_Current As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

            ' Location is a plain path, so the Uri's LocalPath keeps it the plain folder path that
            ' Excel accepts.
            Dim uri As Uri = New Uri(directoryPath_Current)
            Dim directoryPath As String = uri.LocalPath


            'Add-In 
            Dim xlApp As Object
            xlApp = CreateObject("Excel.Application")
            ' AddIns.Add fails when no workbook is open, so an empty one is created first.
            xlApp.Workbooks.Add
            Dim xlAddIn As Object
            xlAddIn = xlApp.AddIns.Add(directoryPath & "\DigitToWords.xll", True)
            ' Registering alone leaves the add-in inactive; this turns it on.
            xlAddIn.Installed = True

            xlApp.Quit
            xlApp = Nothing
            Console.WriteLine("Плагин успешно установлен.")
        Catch ex As Exception
            Console.WriteLine("Ошибка установки плагина: " + ex.Message)
        End Try

        Console.WriteLine("Нажмите любую клавишу.")
        Console.ReadKey()
    End Sub

End Module
