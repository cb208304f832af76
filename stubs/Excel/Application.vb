' Stand-in for Microsoft Excel, which is a host program and is not rebuilt here: only the
' members that ExcelInstall and ExcelUninstall call late-bound. Like Excel, it keeps its
' add-in list between runs, in one file under the user's application-data folder.
<Runtime.InteropServices.ProgId("Excel.Application")>
Public Class Application
    Private Shared ReadOnly ListPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Excel", "AddIns.txt")

    Public ReadOnly Property Workbooks As New Workbooks
    Public ReadOnly Property AddIns As New AddIns(Workbooks)

    Public Sub New()
        If IO.File.Exists(ListPath) Then
            For Each line In IO.File.ReadAllLines(ListPath)
                Dim fields = line.Split(ControlChars.Tab)
                AddIns.List.Add(New AddIn With {.FullName = fields(1), .Installed = Boolean.Parse(fields(0))})
            Next
        End If
    End Sub

    Public Sub Quit()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ListPath))
        IO.File.WriteAllLines(ListPath, AddIns.List.Select(Function(a) a.Installed & ControlChars.Tab & a.FullName))
    End Sub
End Class

Public Class Workbooks
    Friend Count As Integer

    Public Sub Add()
        Count += 1
    End Sub
End Class

Public Class AddIns
    Friend ReadOnly List As New List(Of AddIn)
    Private ReadOnly Workbooks As Workbooks

    Friend Sub New(workbooks As Workbooks)
        Me.Workbooks = workbooks
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    ' 1-based, as in Excel.
    Public Function Item(index As Integer) As AddIn
        Return List(index - 1)
    End Function

    ' Lists the file, not yet installed, or returns the add-in already listed for it.
    Public Function Add(Filename As String, Optional CopyFile As Object = Nothing) As AddIn
        If Workbooks.Count = 0 Then Throw New InvalidOperationException("AddIns.Add needs an open workbook.")
        If Not IO.File.Exists(Filename) Then Throw New IO.FileNotFoundException("Add-in file not found: " & Filename)
        Dim addIn = List.Find(Function(a) a.FullName = Filename)
        If addIn Is Nothing Then
            addIn = New AddIn With {.FullName = Filename}
            List.Add(addIn)
        End If
        Return addIn
    End Function
End Class

Public Class AddIn
    Friend FullName As String
    Public Property Installed As Boolean

    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileName(FullName)
        End Get
    End Property
End Class
