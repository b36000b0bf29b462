Imports System.IO
Imports System.Reflection
Imports FennoTro
Imports Xunit

' The tests change the process's working folder, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test in a fresh working folder holding copies of the named files and folders from the
''' test output folder, and goes back to the output folder afterwards.
''' </summary>
Public MustInherit Class WorkingFolder
    Implements IDisposable

    Private ReadOnly outputFolder As String = Environment.CurrentDirectory
    Protected ReadOnly folder As String

    Protected Sub New(ByVal ParamArray copied() As String)
        folder = Path.Combine(outputFolder, "work", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        For Each name As String In copied
            If Directory.Exists(Path.Combine(outputFolder, name)) Then
                Directory.CreateDirectory(Path.Combine(folder, name))
                For Each file As String In Directory.GetFiles(Path.Combine(outputFolder, name))
                    IO.File.Copy(file, Path.Combine(folder, name, Path.GetFileName(file)))
                Next
            Else
                IO.File.Copy(Path.Combine(outputFolder, name), Path.Combine(folder, name))
            End If
        Next
        ' The engines keep the data folder of their first instance: let that be the output folder.
        Dim engines As New TelviNix.SortingEngine()
        Environment.CurrentDirectory = folder
        ' LexiconUser keeps the folder of its first instance; let this test's first one take its own.
        GetType(LexiconUser).GetField("EXISTPath", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = outputFolder
        Directory.Delete(folder, True)
    End Sub
End Class
