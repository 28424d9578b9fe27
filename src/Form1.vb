' Connects to an OpenCV provider through the CAO engine when the form loads, keeping the engine,
' controller and file object in fields. Each button click runs the file's "Cut" command, decodes
' the returned bytes as an image and shows it. Closing the form releases all three COM objects.
Imports ORiN2.interop.CAO
Imports System.IO
Public Class Form1
    Dim eng As CaoEngine
    Dim ctrl As CaoController
    Dim file As CaoFile

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        eng = New CaoEngineClass
        ctrl = eng.Workspaces(0).AddController("sample", "CaoProv.OpenCV")
        file = ctrl.AddFile("image", "ID=1")
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not Runtime.InteropServices.Marshal.IsComObject(eng) Then Return
        Runtime.InteropServices.Marshal.ReleaseComObject(eng)
        Runtime.InteropServices.Marshal.ReleaseComObject(ctrl)
        Runtime.InteropServices.Marshal.ReleaseComObject(file)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim param(4) As Object
        param(0) = 0
        param(1) = 0
        param(2) = 0
        param(3) = 100
        param(4) = 100

        Dim buf() As Byte
        buf = file.Execute("Cut", param)
        ' The stream is left open because an image loaded from a stream needs it for the image's
        ' lifetime.
        Dim mem As MemoryStream = New MemoryStream(buf)

        Dim shown As Image = PictureBox1.Image
        PictureBox1.Image = Image.FromStream(mem)
        ' The previous image is disposed only after it has been replaced, so the picture box never
        ' holds a disposed image.
        If shown IsNot Nothing Then shown.Dispose()
    End Sub
End Class
