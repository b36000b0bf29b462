''' <summary>
''' On load, points GLBr at the page LE_Glossary.html inside the folder named by GlobalVar.CLOPath.
''' </summary>
Public Class Glossary

    Private Sub Glossary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GLBr.Navigate(GlobalVar.CLOPath & "\LE_Glossary.html")
    End Sub

    Private Sub GLBr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GLBr.Enter

    End Sub
End Class
