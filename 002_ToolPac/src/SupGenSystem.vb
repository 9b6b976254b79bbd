''' <summary>
''' Stateless helpers for the host environment: message pumping, the culture's decimal separator,
''' file backup, lock and size checks, path validation, conversion between absolute and relative
''' paths, an adapter address, process bitness and a version number. GetRelativePath and
''' GetRelativeRev work in opposite directions: one makes a path relative to a file, and the other
''' resolves such a path against that file's folder.
''' </summary>
Public Module SupGenSystem
    Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Function DecimalCharacter() As String
        Return System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    End Function
    Sub BackupFile(ByVal FilNam As String, Optional ByVal RetExi As Boolean = False)
        ' The backup keeps the name with only the extension replaced, e.g. site.dwg becomes
        ' site.bak; with RetExi True an existing backup is kept, otherwise it is overwritten.
        Dim NewFil As String = IO.Path.ChangeExtension(FilNam, ".bak")
        If IO.File.Exists(FilNam) Then
            Dim FlgCop As Boolean = True
            If RetExi Then
                FlgCop = Not IO.File.Exists(NewFil)
            End If
            If FlgCop Then
                IO.File.Copy(FilNam, NewFil, True)
            End If
        End If
    End Sub
    Function FileInUse(ByVal ChkFil As String) As Boolean
        Dim RetVal As Boolean = False
        If IO.File.Exists(ChkFil) Then
            Try
                ' Opening with no sharing fails while any other handle is open, and any exception
                ' counts as in use; a missing file gives False.
                Using strm As IO.FileStream = IO.File.Open(ChkFil, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                    strm.Close()
                End Using
            Catch
                RetVal = True
            End Try
        End If
        Return RetVal
    End Function
    Function FileNameIsValid(ByVal ChkFil As String) As Boolean
        Dim RetVal As Boolean = False
        If ChkFil.IsValid Then
            Dim PthInv As Boolean = False
            For Each InvChr As Char In IO.Path.GetInvalidPathChars()
                If InStr(ChkFil, InvChr) > 0 Then
                    PthInv = True
                    Exit For
                End If
            Next
            RetVal = Not PthInv
        End If
        Return RetVal
    End Function
    Function FileSize(ByVal FilNam As String) As Long
        Dim Fi As New IO.FileInfo(FilNam)
        Return Fi.Length
    End Function
    Function FileTime(ByVal FilNam As String) As String
        Return IO.File.GetLastWriteTime(FilNam).ToString("u")
    End Function
    Public Function GetRelativePath(ByVal PriPth As String, ByVal SecPth As String) As String
        'gets a relative path from Primary to Secondary
        Dim strRelativePath As String = SecPth
        If Not String.IsNullOrEmpty(PriPth) AndAlso Not String.IsNullOrEmpty(SecPth) Then
            ' Both paths must be absolute or the Uri constructor throws; C:\a\b\x.dwg to
            ' C:\a\c\y.dwg gives ..\c\y.dwg. Differing schemes or an empty input return SecPth
            ' unchanged.
            Dim uriPrimary As Uri = New Uri(PriPth)
            Dim uriSecondary As Uri = New Uri(SecPth)
            If uriPrimary.Scheme.Equals(uriSecondary.Scheme) Then
                strRelativePath = Uri.UnescapeDataString(
                                uriPrimary.MakeRelativeUri(uriSecondary).ToString()).Replace("/", "\")
            End If
        End If
        Return strRelativePath
    End Function
    Function GetRelativeRev(ByVal BasNam As String, ByVal RelNam As String) As String
        Dim ForNam As String = ""
        Dim PthNam As String = IO.Path.GetDirectoryName(BasNam)
        PthNam &= IIf(PthNam.EndsWith("\"), "", "\")
        Try
            ' Resolves against the folder of BasNam, e.g. C:\a\b\x.dwg with ..\c\y.dwg gives
            ' C:\a\c\y.dwg; if GetFullPath throws, the result is an empty string.
            ForNam = IO.Path.GetFullPath(PthNam & RelNam)
        Catch ex As Exception
        End Try
        Return ForNam
    End Function
    Function IsRelativeName(ByVal ChkNam As String) As Boolean
        Dim RetVal As Boolean = False
        ' A leading dot, or no colon and no \\ share prefix, means relative; a name with a colon
        ' is relative only when GetDirectoryName returns an empty string for it.
        If ChkNam.StartsWith(".") Then
            RetVal = True
        Else
            If Not ChkNam.Contains(":") Then
                If Not ChkNam.StartsWith("\\") Then
                    RetVal = True
                End If
            Else
                If IO.Path.GetDirectoryName(ChkNam) = "" Then
                    RetVal = True
                End If
            End If
        End If
        Return RetVal
    End Function
    Function GetMacAddress() As String
        Try
            Dim MacAddressString As New List(Of String)()
            ' Dial-up, loopback and tunnel adapters are skipped, as are empty addresses and one
            ' fixed value; sorting makes the lowest address string win regardless of enumeration
            ' order.
            For Each adapter As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
                Select Case adapter.NetworkInterfaceType
                    Case Net.NetworkInformation.NetworkInterfaceType.Ppp, Net.NetworkInformation.NetworkInterfaceType.Loopback, Net.NetworkInformation.NetworkInterfaceType.Tunnel
                        'skip it
                    Case Else
                        If Not adapter.GetPhysicalAddress().ToString() = String.Empty AndAlso Not adapter.GetPhysicalAddress().ToString() = "00000000000000E0" Then
                            MacAddressString.Add(adapter.GetPhysicalAddress().ToString())
                        End If
                End Select
            Next
            MacAddressString.Sort()
            ' An empty list makes this index fail, so the Catch returns an empty string.
            Return MacAddressString(0)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Function SystemBits() As Integer
        ' An 8-byte IntPtr gives 64, a 4-byte one 32.
        Return System.Runtime.InteropServices.Marshal.SizeOf(GetType(IntPtr)) * 8
    End Function
    Function ToSingle(ByVal SysVer As Version) As Single
        Return SysVer.Major + SysVer.Minor / 10
    End Function
End Module
