#If Not ZcadPrj Then
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
#End If
''' <summary>
''' Exposes one shared Boolean setting, LayLit, read and written through RegGetValue and RegPutValue
''' under ToolPac and AppGenSet.
''' </summary>
Public NotInheritable Class AppDefault
  Public Shared Property LayLitObj() As Boolean
    Get
      Return CBool(RegGetValue("ToolPac", "AppGenSet", "LayLit", True))
    End Get
    Set(ByVal Value As Boolean)
      RegPutValue("ToolPac", "AppGenSet", "LayLit", Value)
    End Set
  End Property
End Class
