''' <summary>
''' Draws a 300×200 picture into the temp folder once and names it in OPENCV_IMAGE1 as image memory
''' 1. The tests then drive Form1: clicking Button1 must leave a 100×100 image in PictureBox1 equal
''' to the picture's top-left corner, and closing a shown form must dispose it.
''' </summary>
Public Class Form1Tests
    ' A 300×200 picture: its top-left 50×50 red, the rest of the top-left 100×100 blue, the rest green.
    Shared Sub New()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "cutimage-test.bmp")
        Using picture As New Bitmap(300, 200), g = Graphics.FromImage(picture)
            g.Clear(Color.Lime)
            g.FillRectangle(Brushes.Blue, 0, 0, 100, 100)
            g.FillRectangle(Brushes.Red, 0, 0, 50, 50)
            picture.Save(path, Imaging.ImageFormat.Bmp)
        End Using
        ' Set in the shared constructor so it precedes every test's Form1.
        Environment.SetEnvironmentVariable("OPENCV_IMAGE1", path)
    End Sub

    <Fact>
    Sub CutShowsTopLeft100x100()
        Using form As New CutImage.Form1
            form.Show()
            CType(form.Controls("Button1"), Button).PerformClick()
            Dim cut As Bitmap = CType(form.Controls("PictureBox1"), PictureBox).Image
            Assert.Equal(New Size(100, 100), cut.Size)
            For y = 0 To 99
                For x = 0 To 99
                    ' ARGB values are compared because Color equality also compares names.
                    Assert.Equal(If(x < 50 AndAlso y < 50, Color.Red, Color.Blue).ToArgb(), cut.GetPixel(x, y).ToArgb())
                Next
            Next
        End Using
    End Sub

    <Fact>
    Sub CloseDisposesForm()
        Dim form As New CutImage.Form1
        form.Show()
        form.Close()
        Assert.True(form.IsDisposed)
    End Sub
End Class
