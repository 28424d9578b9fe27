' Stand-in for the ORiN2 CAO engine (a Windows COM server) and its OpenCV provider CaoProv.OpenCV:
' only the members that CutImage calls. Image memory n holds the picture file that the
' environment variable OPENCV_IMAGE<n> names.
Public Class CaoEngine
    Public ReadOnly Property Workspaces As New List(Of CaoWorkspace) From {New CaoWorkspace}
End Class

Public Class CaoEngineClass
    Inherits CaoEngine
End Class

Public Class CaoWorkspace
    Public Function AddController(name As String, provider As String) As CaoController
        Return New CaoController
    End Function
End Class

Public Class CaoController
    Public Function AddFile(name As String, options As String) As CaoFile
        Return New CaoFile With {.Id = options.Split("="c)(1)}
    End Function
End Class

Public Class CaoFile
    Public Id As String

    ' "Cut" with {outputId 0, x, y, width, height}: the area as the bytes of a 24-bit Windows bitmap file.
    Public Function Execute(command As String, param As Object) As Object
        If command <> "Cut" OrElse param(0) <> 0 Then Throw New NotSupportedException(command & " to output " & param(0))
        Dim path = Environment.GetEnvironmentVariable("OPENCV_IMAGE" & Id)
        If String.IsNullOrEmpty(path) Then Throw New InvalidOperationException("Image memory " & Id & " is empty: set OPENCV_IMAGE" & Id & " to a picture file.")
        Using picture As New Bitmap(path), cut = picture.Clone(New Rectangle(param(1), param(2), param(3), param(4)), PixelFormat.Format24bppRgb), mem As New MemoryStream
            cut.Save(mem, ImageFormat.Bmp)
            Return mem.ToArray()
        End Using
    End Function
End Class
