Imports System.Runtime.CompilerServices
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Public Module SupExtVector3d

  <Runpac(), Extension()>
  Public Function IsNormal(ChkVec As Vector3d) As Boolean
    '—————————————————————————————————————————————————————————————— IsNormal
    '
    ' Description: Test to see if vector is normal with no flipping.
    '
    ' Examples:    ChkVec.IsNormal()
    '
    ' Returns:     True if normal, False if not.
    '
    '—————————————————————————————————————————————————————————————— 19.0.0.0

    Dim RetBoo As Boolean = False

    ' Each component goes through RoundTo with 8 before the compare, so floating-point residue
    ' left by earlier arithmetic does not make an upward direction fail. Only (0, 0, 1) after
    ' rounding passes, so a longer vector such as (0, 0, 2) returns False.
    If RoundTo(ChkVec.X, 8).Equals(0.0R) Then
      If RoundTo(ChkVec.Y, 8).Equals(0.0R) Then
        If RoundTo(ChkVec.Z, 8).Equals(1.0R) Then
          RetBoo = True
        End If
      End If
    End If

    Return RetBoo
    '
  End Function

  <Runpac(), Extension()>
  Public Function IsInverted(ChkVec As Vector3d) As Boolean
    '⁄———————————————————————————————————————————————————————————— IsInverted
    '
    ' Description: Test to see if vector is normal with Z flipped.
    '
    ' Examples:    ChkVec.IsInverted()
    '
    ' Returns:     True if Inverted, False if not.
    '
    '—————————————————————————————————————————————————————————————— 19.0.0.0

    Dim RetBoo As Boolean = False

    ' Same rounded test as IsNormal, but Z must be -1. A downward vector that is not unit length,
    ' such as (0, 0, -3), returns False.
    If RoundTo(ChkVec.X, 8).Equals(0.0R) Then
      If RoundTo(ChkVec.Y, 8).Equals(0.0R) Then
        If RoundTo(ChkVec.Z, 8).Equals(-1.0R) Then
          RetBoo = True
        End If
      End If
    End If

    Return RetBoo
    '
  End Function

End Module
