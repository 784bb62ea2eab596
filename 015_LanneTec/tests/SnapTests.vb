Imports System.IO
Imports LMWebCreatorCommon.Context

Public Class SnapTests
    Inherits PageFixture

    ''' <summary>A snapshot object whose page is a red box.</summary>
    Private Class RedBox
        Inherits CLMManageObjectSnap
        ''' <summary>
        ''' The HTML is a div, with the object's name as its id and a red background, so a correct
        ''' snapshot is red at the pixel the test checks.
        ''' </summary>
        Protected Overrides Function BuildHTMLString(Optional ByVal rgbString As String = "") As String
            Return "<div id='" & ObjectName & "' style='background:#ff0000'></div>"
        End Function
        ''' <summary>
        ''' 120 by 60 matches the test's bitmap and Draw rectangle, so pixel (60, 30) is the middle
        ''' of the object.
        ''' </summary>
        Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
            w = 120
            h = 60
        End Sub
    End Class

    <Fact>
    Public Sub PreviewPageIsSnappedIntoTheObjectsBitmap()
        CoreCtx.IsHeadLess = False
        CoreCtx.ExecutablePath = Application.ExecutablePath
        Dim obj = m_kernel.AddObject("REDBOX.DLL", New RedBox())
        ' The expected file name joins the page name, the object name REDBOX1 and
        ' "_draw.html.png", inside the folder's temp subfolder.
        Dim snap = m_dir & "temp" & Path.DirectorySeparatorChar & "index_REDBOX1_draw.html.png"
        Dim deadline = DateTime.Now.AddSeconds(60)
        Using bmp As New Bitmap(120, 60)
            ' Draw is repeated every 250 ms until the centre pixel is red or 60 seconds pass; on a
            ' timeout the loop just ends and the asserts below report it.
            Do
                Threading.Thread.Sleep(250)
                Using g = Graphics.FromImage(bmp)
                    obj.ManageObject.Draw(g, 0, 0, 120, 60)
                End Using
            Loop Until bmp.GetPixel(60, 30).ToArgb() = Color.Red.ToArgb() OrElse DateTime.Now > deadline
            Assert.True(File.Exists(snap))
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(60, 30).ToArgb())
        End Using
    End Sub

End Class
