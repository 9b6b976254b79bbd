''' <summary>
''' Holds a line's start and end points, which are set once by the constructor and exposed
''' read-only; polyline intersection reads them through StartPoint and EndPoint. Colour, layer,
''' linetype, lineweight, handle and thickness keep their initial values.
''' </summary>
Public Class DsLineClass
    Private _Color As Long = 256
    Private _Layer As String = "0"
    Private _Linetype As String = "Continuous"
    Private _Lineweight As Single = 0 'Millimeters

    Private _Handle As Long = -1 'Acad Handle as returned from dlls
    Private _Thickness As Double = 0

    Private _BegPnt As PointXYZ
    Private _EndPnt As PointXYZ

    Public ReadOnly Property EndPoint As PointXYZ
        Get
            Return _EndPnt
        End Get
    End Property

    Public Sub New(ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ)
        _BegPnt = BegPnt
        _EndPnt = EndPnt
    End Sub

    Public ReadOnly Property StartPoint As PointXYZ
        Get
            Return _BegPnt
        End Get
    End Property

End Class
