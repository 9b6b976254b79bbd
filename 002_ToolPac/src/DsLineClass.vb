''' <summary>
''' Stores a line segment's two end points, set once by the constructor and read back through
''' StartPoint and EndPoint; the color, layer, linetype and handle fields keep their defaults and
''' are never exposed.
''' </summary>
Public Class DsLineClass
    Private _Color As Long = 256
    Private _Layer As String = "0"
    Private _Linetype As String = "Continuous"
    Private _Lineweight As Single = Nothing
    Private _Handle As Long = -1
    Private _Thickness As Double = Nothing
    Private _BegPnt As GenTypeDef.PointXYZ
    Private _EndPnt As GenTypeDef.PointXYZ
    ReadOnly Property EndPoint As GenTypeDef.PointXYZ
        Get
            Return _EndPnt
        End Get
    End Property
    ''' <summary>
    ''' Argument order matters, because StartPoint returns BegPnt and EndPoint returns EndPnt.
    ''' </summary>
    Sub New(BegPnt As GenTypeDef.PointXYZ, EndPnt As GenTypeDef.PointXYZ)
        _BegPnt = BegPnt
        _EndPnt = EndPnt
    End Sub
    ReadOnly Property StartPoint As GenTypeDef.PointXYZ
        Get
            Return _BegPnt
        End Get
    End Property
End Class
