Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
''' <summary>
''' As a Visual Basic Module, its routines are shared and take the Editor as an ordinary argument.
''' </summary>
Public Module EditorExt
    Public Sub TurnForcedPickOn(CurEdt As Editor)
    End Sub
    Public Sub TurnForcedPickOff(CurEdt As Editor)
    End Sub
End Module
