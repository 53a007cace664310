' Stand-in for DevIL.NET's image loader, which cannot be had here: .dds through the NuGet package
' Pfim, other pictures (.jpg) through System.Drawing. Files are opened as streams so that the
' program's backslash paths resolve under Mono's MONO_IOMAP.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Namespace DevIL
    Public Class DevIL
        Public Shared Function LoadBitmap(ByVal path As String) As Bitmap
            Using stream As FileStream = File.OpenRead(path)
                If Not path.ToLower().EndsWith(".dds") Then
                    Using picture As New Bitmap(stream)
                        Return New Bitmap(picture)
                    End Using
                End If
                Using image As Global.Pfim.IImage = Global.Pfim.Pfim.FromStream(stream)
                    Dim format As PixelFormat = If(image.Format = Global.Pfim.ImageFormat.Rgba32, PixelFormat.Format32bppArgb, PixelFormat.Format24bppRgb)
                    Dim result As New Bitmap(image.Width, image.Height, format)
                    Dim data As BitmapData = result.LockBits(New Rectangle(0, 0, image.Width, image.Height), ImageLockMode.WriteOnly, format)
                    For row As Integer = 0 To image.Height - 1
                        Marshal.Copy(image.Data, row * image.Stride, data.Scan0 + row * data.Stride, Math.Min(image.Stride, data.Stride))
                    Next
                    result.UnlockBits(data)
                    Return result
                End Using
            End Using
        End Function
    End Class
End Namespace
