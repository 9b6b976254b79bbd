' Gives fast per-pixel access to an image by drawing it into a new 32-bit ARGB bitmap, locking
' that bitmap's bits and copying them into a byte array. GetPixel and SetPixel work only on the
' array. Dispose copies the array back into the locked bits, then unlocks and disposes the working
' bitmap. The bitmap passed in is only read.
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Class LockedBitmap
    Implements IDisposable

    Private SrcBmp As Bitmap = Nothing
    Private BmpOrg As IntPtr = IntPtr.Zero
    Private BmpDat As BitmapData = Nothing
    ''' <summary>
    ''' Four bytes per pixel in blue, green, red, alpha order, with rows stored end to end and no
    ''' padding.
    ''' </summary>
    Private PixArr() As Byte
    Private SrcWid As Integer
    Private SrcHgt As Integer

    ReadOnly Property Width() As Integer
        Get
            Return SrcWid
        End Get
    End Property

    ReadOnly Property Height() As Integer
        Get
            Return SrcHgt
        End Get
    End Property

    Public Sub New(ByVal UseBmp As Bitmap)
        Dim ArdSiz As Integer
        Dim WrkRct As Rectangle

        'Create a copy in a known format (so locking is well known too)
        SrcBmp = New Bitmap(UseBmp.Width, UseBmp.Height, PixelFormat.Format32bppArgb)
        Using WrkGrf As Graphics = Graphics.FromImage(SrcBmp)
            WrkGrf.DrawImage(UseBmp, New Rectangle(0, 0, UseBmp.Width, UseBmp.Height))
        End Using

        'Get the dimensions of the image
        SrcWid = SrcBmp.Width
        SrcHgt = SrcBmp.Height

        'Figure out how big to make the array
        ArdSiz = Me.Width * Me.Height

        'Create a Rectangle structure the size of the image
        WrkRct = New Rectangle(0, 0, Me.Width, Me.Height)
        'Lock the image
        BmpDat = SrcBmp.LockBits(WrkRct,
                                 ImageLockMode.ReadWrite,
                                 SrcBmp.PixelFormat)

        'Create the array
        ReDim PixArr(ArdSiz * 4 - 1)
        ' The lock is held for the object's whole lifetime, and Scan0 is kept so Dispose can write
        ' back to the same memory.
        BmpOrg = BmpDat.Scan0

        Marshal.Copy(BmpOrg, PixArr, 0, PixArr.Length)
    End Sub

    Public Function GetPixel(ByVal x As Integer, ByVal y As Integer) As Color
        Dim Ind As Integer
        Dim PixTrp As Byte
        Dim PixRed As Byte
        Dim PixGre As Byte
        Dim PixBlu As Byte

        PixTrp = 0
        PixRed = 0
        PixGre = 0
        PixBlu = 0

        ' A 32bpp row is exactly Width*4 bytes, so no stride is needed: pixel (2,1) in a 10-wide
        ' image starts at (1*10+2)*4 = 48.
        Ind = ((y * SrcWid + x) * 4)
        PixBlu = PixArr(Ind + 0)
        PixGre = PixArr(Ind + 1)
        PixRed = PixArr(Ind + 2)
        PixTrp = PixArr(Ind + 3)

        Return Color.FromArgb(PixTrp, PixRed, PixGre, PixBlu)
    End Function

    Public Sub SetPixel(ByVal x As Integer, ByVal y As Integer, ByVal color As Color)
        Dim ind As Integer

        ind = ((y * Me.Width + x) * 4)
        PixArr(ind + 0) = color.B
        PixArr(ind + 1) = color.G
        PixArr(ind + 2) = color.R
        PixArr(ind + 3) = color.A
    End Sub

    Private _Disposed As Boolean = False
    Protected Overridable Overloads Sub Dispose(ByVal Disposing As Boolean)
        ' Only the first call writes back and releases the bitmap; later calls return at once.
        If _Disposed Then Return
        If Disposing Then
            'Copy the RGB values back to the bitmap
            Try
                Marshal.Copy(PixArr, 0, BmpOrg, PixArr.Length)
                'Unlock the bits
                SrcBmp.UnlockBits(BmpDat)
                SrcBmp.Dispose()
            Catch ex As Exception
                Throw ex
            End Try
        End If
        _Disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
