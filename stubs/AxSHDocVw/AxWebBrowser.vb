' Stand-in for Internet Explorer's ActiveX browser control (AxSHDocVw.AxWebBrowser), which is a
' renderer that cannot run here. It holds only the members the program calls: Navigate shows the
' page's text so that a person can read it, and ExecWB's print command draws the shown page on a
' blank page and shows it in a window, since there is no printer.
Imports System.Drawing
Imports System.Text.RegularExpressions

Namespace SHDocVw
    Public Enum OLECMDID
        OLECMDID_PRINT = 6
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DODEFAULT = 0
    End Enum
End Namespace

Namespace AxSHDocVw
    Public Class AxWebBrowser
        Inherits TextBox
        Implements System.ComponentModel.ISupportInitialize

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Both
        End Sub

        ''' <summary>
        ''' The control's saved state; the stand-in has none to restore.
        ''' </summary>
        Public Property OcxState As AxHost.State

        ''' <summary>
        ''' Reads the page at path (its byte-order mark picks the encoding) and shows its text: rows
        ''' and breaks become new lines, cells tabs, and the other tags are dropped.
        ''' </summary>
        Public Sub Navigate(ByVal path As String)
            Dim page As String = System.IO.File.ReadAllText(path)
            page = Regex.Replace(page, "<(br|tr|p|center|/table)\b[^>]*>", vbCrLf, RegexOptions.IgnoreCase)
            page = Regex.Replace(page, "<(td|th)\b[^>]*>", vbTab, RegexOptions.IgnoreCase)
            page = Regex.Replace(page, "<[^>]*>", "")
            Text = System.Net.WebUtility.HtmlDecode(page).Trim()
        End Sub

        ''' <summary>
        ''' Print: draws the shown page on a white letter-size page (100 pixels an inch, margins of an
        ''' inch) and shows it in a window titled "Print preview", which does not block the program.
        ''' </summary>
        Public Sub ExecWB(ByVal command As SHDocVw.OLECMDID, ByVal options As SHDocVw.OLECMDEXECOPT)
            If command <> SHDocVw.OLECMDID.OLECMDID_PRINT Then Return
            Dim page As New Bitmap(850, 1100)
            Using graphics As Graphics = Graphics.FromImage(page)
                graphics.Clear(Color.White)
                PrintShownPage(graphics, New Rectangle(100, 100, 650, 900))
            End Using
            Dim preview As New Form()
            preview.Text = "Print preview"
            preview.Controls.Add(New PictureBox() With {.Image = page, .Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom})
            preview.Show()
        End Sub

        Private Sub PrintShownPage(ByVal graphics As Graphics, ByVal marginBounds As Rectangle)
            graphics.DrawString(Text, Font, Brushes.Black, marginBounds)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
