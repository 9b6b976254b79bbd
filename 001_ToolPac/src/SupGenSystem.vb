' Collects independent system helpers: UI message pumping, culture and platform queries, file
' backup, in-use and name checks, a recursive file search that skips unreadable folders, and
' conversion between absolute and relative paths. The methods share no state, and only GetFiles
' calls itself, once per subfolder. Several return a neutral value, such as an empty string or
' array, instead of throwing.
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq

Public Module SupGenSystem
    Public Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' The separator is read from the current culture on each call, so it follows the user's
    ''' regional settings; many European cultures give a comma.
    ''' </summary>
    Public Function DecimalCharacter() As String
        Return System.Globalization.CultureInfo.CurrentCulture().NumberFormat.NumberDecimalSeparator
    End Function
    ''' <summary>
    ''' For example, data.txt is copied to data.bak, replacing any older backup. With RetExi True,
    ''' an existing backup is kept instead. A missing source file does nothing.
    ''' </summary>
    Public Sub BackupFile(ByVal FilNam As String, Optional ByVal RetExi As Boolean = False)
        Dim BakNam As String = System.IO.Path.ChangeExtension(FilNam, ".bak")
        If System.IO.File.Exists(FilNam) Then
            Dim BakFil As Boolean = True
            If RetExi Then
                BakFil = Not System.IO.File.Exists(BakNam)
            End If
            If BakFil Then
                System.IO.File.Copy(FilNam, BakNam, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Like Directory.GetFiles, but a folder that can't be read is skipped, so the search goes on.
    ''' </summary>
    Public Function GetFiles(ByVal SrcFol As String, ByVal FilPat As String, ByVal SchOpt As SearchOption) As String()
        Dim FilLst As New List(Of String)
        Try
            FilLst.AddRange(Directory.GetFiles(SrcFol, FilPat))
            If SchOpt = SearchOption.AllDirectories Then
                For Each SubFol As String In Directory.GetDirectories(SrcFol)
                    ' Each subfolder gets its own Try, so an unreadable branch returns what it
                    ' found and its sibling folders are still searched.
                    FilLst.AddRange(GetFiles(SubFol, FilPat, SchOpt))
                Next
            End If
        Catch ex As UnauthorizedAccessException
        End Try
        Return FilLst.ToArray
    End Function
    Public Function FileInUse(ByVal ChkFil As String) As Boolean
        Dim Ret As Boolean = False
        If System.IO.File.Exists(ChkFil) Then
            Try
                ' The open fails while another process holds the file. A successful open exits
                ' with the default result False, and a missing file also gives False.
                Using Str As System.IO.FileStream = System.IO.File.Open(ChkFil, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                    Str.Close()
                    Exit Function
                End Using
            Catch
                ' Any failure to open, such as missing permission, is reported as in use.
                Ret = True
            End Try
        End If
        Return Ret
    End Function
    Public Function FileNameIsValid(ByVal ChkFil As String) As Boolean
        Dim Ret As Boolean = False
        If ChkFil.IsValid Then
            Dim Inv As Boolean = False
            For Each VC In System.IO.Path.GetInvalidPathChars()
                If InStr(ChkFil, VC) > 0 Then
                    Inv = True
                    Exit For
                End If
            Next
            Ret = Not Inv
        End If
        Return Ret
    End Function
    Public Function FileSize(ByVal FilNam As String) As Long
        Dim StrInf As New IO.FileInfo(FilNam)
        Return StrInf.Length
    End Function
    Public Function FileTime(ByVal FilNam As String) As String
        Return File.GetLastWriteTime(FilNam).ToString("u")
    End Function
    ''' <summary>
    ''' Returns a relative path of the secondary path relative to the primary path.
    ''' </summary>
    ''' <param name="PriPth">Typically a complete path</param>
    ''' <param name="SecPth">Typically a complete path that is not related to the primary</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRelativePath(ByVal PriPth As String, ByVal SecPth As String) As String
        Dim Rtn As String = SecPth
        If String.IsNullOrEmpty(PriPth) = False AndAlso String.IsNullOrEmpty(SecPth) = False Then
            ' Both paths must be absolute for the Uri constructor. The last segment of PriPth is
            ' treated as a file name and dropped, so a folder path needs a trailing separator.
            Dim PriUri As New System.Uri(PriPth)
            Dim SecUri As New System.Uri(SecPth)
            If PriUri.Scheme.Equals(SecUri.Scheme) Then
                Dim RelUri = PriUri.MakeRelativeUri(SecUri)
                ' For example, C:\a\b\x.txt and C:\a\c\y.txt give ../c/y.txt, which is unescaped
                ' and becomes ..\c\y.txt on Windows. If the two schemes differ, SecPth is returned
                ' unchanged.
                Rtn = System.Uri.UnescapeDataString(RelUri.ToString()).Replace("/", IO.Path.DirectorySeparatorChar)
            End If
        End If
        Return Rtn
    End Function
    Public Function GetRelativeRev(ByVal BasNam As String, ByVal RelNam As String) As String
        Dim Rtn As String = ""
        Dim BasPth As String = System.IO.Path.GetDirectoryName(BasNam)
        ' The separator makes RelNam join the folder rather than its last name. GetFullPath then
        ' resolves any .. parts: C:\a\b\f.txt with ..\c\g.txt gives C:\a\c\g.txt. Any failure
        ' returns an empty string.
        BasPth = BasPth & IIf(BasPth.EndsWith(IO.Path.DirectorySeparatorChar), "", "/")
        Try
            Rtn = System.IO.Path.GetFullPath(BasPth & RelNam)
        Catch ex As Exception

        End Try
        Return Rtn
    End Function
    ''' <summary>
    ''' A leading "." is always relative. Without a colon, only UNC names (\\) and rooted names (/)
    ''' are treated as absolute.
    ''' </summary>
    Public Function IsRelativeName(ByVal ChkNam As String) As Boolean
        Dim Ret As Boolean = False
        If ChkNam.StartsWith(".") Then
            Ret = True
        ElseIf ChkNam.Contains(":") = False Then
            If ChkNam.StartsWith("\\") = False AndAlso ChkNam.StartsWith("/") = False Then
                Ret = True
            End If
        ElseIf System.IO.Path.GetDirectoryName(ChkNam) = "" Then
            Ret = True
        End If

        Return Ret
    End Function
#Region "Microsft System"
    ''' <summary>
    ''' Gets the MAC address of this machine.
    ''' </summary>
    ''' <returns>First non-zero MAC address</returns>
    ''' <remarks>
    ''' <comment>
    ''' Check so that MAC is not nonsense of all 0;
    ''' "00000000000000E0" leads to infinite loop in Cisco AnyConnect.
    ''' </comment>
    ''' </remarks>
    Public Function GetMacAddress() As String
        Try
            Dim MacAdr As New List(Of String)
            For Each Nic As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
                Select Case Nic.NetworkInterfaceType
                    Case Net.NetworkInformation.NetworkInterfaceType.Tunnel,
                         Net.NetworkInformation.NetworkInterfaceType.Loopback,
                         Net.NetworkInformation.NetworkInterfaceType.Ppp
                    Case Else
                        If Nic.GetPhysicalAddress.ToString() <> String.Empty AndAlso Nic.GetPhysicalAddress.ToString() <> "00000000000000E0" Then
                            MacAdr.Add(Nic.GetPhysicalAddress.ToString())
                        End If
                End Select
            Next
            ' Sorting picks the lowest address text whatever the adapter order. If no address is
            ' left, indexing the empty list throws and an empty string is returned.
            MacAdr.Sort()
            Return MacAdr(0)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#End Region
    Public Function SystemBits() As Integer
        ' IntPtr takes 4 or 8 bytes, so the result is 32 or 64 for the running process.
        Return Runtime.InteropServices.Marshal.SizeOf(GetType(IntPtr)) * 8
    End Function
    Public Function ToSingle(ByVal SysVer As System.Version) As Single
        ' Version 2.5 gives 2.5, but a Minor of 10 or more carries into the whole part, so 2.12
        ' gives 3.2.
        Return CSng(SysVer.Major + SysVer.Minor / 10.0)
    End Function
End Module
