Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sortEng As New SortingEngine()
        Dim array() As String = {"កដ", "កាកសក"}

        ' Any error from the sort, including a rejected non-number, is shown in a message box
        ' instead of ending the form load.
        Try

            sortEng.sortNumber(array, TelviNix.FORMAT.METRICSYSTEM)
            MsgBox("Finished")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
