' Plain stand-in for the product's raster-to-vector tracer (imagvect.exe): it writes one line segment per horizontal run
' of dark pixels (brightness below 0.5) of each pixel row, in the .VEC text form ("Lx1,y1,x2,y2"), in pixel units, y upward.
' Usage: imagvect <image file> <vector file> <parameter file>; the parameter file is not read (no setting applies to runs).
Imports System.Drawing
Imports System.IO

Module ImagVect

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: imagvect <image file> <vector file> [parameter file]")
            Return 1
        End If
        Using bmp As New Bitmap(args(0)), out As New StreamWriter(args(1))
            For row As Integer = 0 To bmp.Height - 1
                Dim y As Integer = bmp.Height - row
                Dim start As Integer = -1
                For col As Integer = 0 To bmp.Width
                    Dim dark As Boolean = col < bmp.Width AndAlso bmp.GetPixel(col, row).GetBrightness() < 0.5
                    If dark AndAlso start < 0 Then start = col
                    If Not dark AndAlso start >= 0 Then
                        ' The segment spans the run's pixels from the left edge of its first to the right edge of its last.
                        out.WriteLine("L" & start & "," & y & "," & col & "," & y)
                        start = -1
                    End If
                Next
            Next
        End Using
        Return 0
    End Function

End Module
