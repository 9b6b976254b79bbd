' Groups independent helpers for the host environment: pumping the Windows Forms message queue,
' reading the current culture's decimal separator, file chores (a backup copy, an exclusive-lock
' test, a character check, size and timestamp), converting paths between absolute and relative
' forms, picking a network adapter address, and reporting process bitness and a version as one
' number. The methods share no state and need no call order. Each works only on its arguments and
' on the file system, network stack or culture it queries. Some catch failures and return a
' fallback, such as an empty string or "in use", while FileSize and GetRelativePath let exceptions
' reach the caller.
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Public Module SupGenSystem
    ''' <summary>
    ''' Processes pending window messages so the UI stays responsive inside long loops; any UI event
    ''' handlers queued meanwhile run inside this call.
    ''' </summary>
    Public Sub DoEvents()

        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Follows the current thread culture, so the separator can be a comma or a period depending on
    ''' regional settings.
    ''' </summary>
    Public Function DecimalCharacter() As String
        Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    End Function
    ''' <summary>
    ''' Copies FilNam to the same path with a .bak extension and overwrites an older backup, unless
    ''' RetExi is True, in which case an existing backup is kept untouched; a missing source file
    ''' does nothing.
    ''' </summary>
    Public Sub BackupFile(FilNam As String, Optional RetExi As Boolean = False)
        Dim BakNam As String = Path.ChangeExtension(FilNam, ".bak")
        Dim BakExi As Boolean
        Dim CopFil As Boolean
        Dim ExiFil As Boolean
        ExiFil = File.Exists(FilNam)
        If ExiFil Then
            CopFil = True
            If RetExi Then
                BakExi = File.Exists(BakNam)
                CopFil = Not BakExi
            End If
            If CopFil Then
                File.Copy(FilNam, BakNam, True)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Tries to open the file for read/write with no sharing; any failure, including access denied,
    ''' is reported as in use, while a file that does not exist returns False.
    ''' </summary>
    Public Function FileInUse(ChkFil As String) As Boolean

        Dim FilInu As Boolean = False
        If File.Exists(ChkFil) Then
            Try
                Using fs As FileStream = File.Open(ChkFil, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                    fs.Close()
                End Using
            Catch
                FilInu = True
            End Try
        End If

        Return FilInu

    End Function
    ''' <summary>
    ''' False unless the string passes SupExtStrings.IsValid and contains none of the characters
    ''' returned by Path.GetInvalidPathChars.
    ''' </summary>
    Public Function FileNameIsValid(ChkFil As String) As Boolean
        Dim illegalInString As Boolean
        Dim RetRes As Boolean

        RetRes = False
        If SupExtStrings.IsValid(ChkFil) Then
            illegalInString = False 'check if chars are all legal
            For Each c As Char In Path.GetInvalidPathChars
                If InStr(ChkFil, c) > 0 Then
                    illegalInString = True
                    Exit For
                End If
            Next
            RetRes = Not illegalInString
        End If
        Return RetRes

    End Function
    ''' <summary>
    ''' There is no existence check, so a missing file makes FileInfo.Length throw to the caller.
    ''' </summary>
    Public Function FileSize(FilNam As String) As Long

        Dim NamInf As New System.IO.FileInfo(FilNam)
        Return NamInf.Length

    End Function
    ''' <summary>
    ''' The "u" pattern gives fixed-width, year-first text, so the results sort correctly when
    ''' compared as plain strings.
    ''' </summary>
    Public Function FileTime(FilNam As String) As String
        Return File.GetLastWriteTime(FilNam).ToString("u")
    End Function
    ''' <summary>
    ''' Builds SecPth relative to PriPth with Uri.MakeRelativeUri, so both must be absolute or the
    ''' Uri constructor throws. PriPth counts as a file: C:\a\b\x.dwg and C:\a\c\y.txt give
    ''' ..\c\y.txt. Empty input or differing schemes return SecPth unchanged.
    ''' </summary>
    Public Function GetRelativePath(PriPth As String, SecPth As String) As String
        Dim RelPth As String = SecPth
        If Not String.IsNullOrEmpty(PriPth) AndAlso Not String.IsNullOrEmpty(SecPth) Then
            Dim PriUri As New Uri(PriPth)
            Dim SecUri As New Uri(SecPth)
            If PriUri.Scheme.Equals(SecUri.Scheme) Then
                Dim RelUrl As Uri = PriUri.MakeRelativeUri(SecUri)
                ' Uri text is escaped and slash-separated; unescaping restores spaces and similar
                ' characters before the slashes become backslashes.
                RelPth = Uri.UnescapeDataString(RelUrl.ToString()).Replace("/", "\")
            End If
        End If
        Return RelPth
    End Function
    ''' <summary>
    ''' Resolves RelNam against the folder of BasNam, e.g. C:\p\dwg\a.dwg with ..\x.txt gives
    ''' C:\p\x.txt; a path that GetFullPath rejects yields an empty string.
    ''' </summary>
    Public Function GetRelativeRev(BasNam As String, RelNam As String) As String
        Dim RelPth As String
        Dim RelRev As String = ""
        RelPth = Path.GetDirectoryName(BasNam)
        RelPth &= IIf(RelPth.EndsWith("\"), "", "\")
        Try
            RelRev = Path.GetFullPath(RelPth & RelNam)
        Catch ex As Exception
        End Try

        Return RelRev

    End Function
    ''' <summary>
    ''' Rules in order: a leading dot means relative; no colon means relative unless the name starts
    ''' with a UNC double backslash; a name with a colon is relative only when GetDirectoryName
    ''' returns an empty string.
    ''' </summary>
    Public Function IsRelativeName(ChkNam As String) As Boolean
        Dim RetRes As Boolean

        RetRes = False
        If ChkNam.StartsWith(".") Then
            RetRes = True
        ElseIf Not ChkNam.Contains(":") Then
            If Not ChkNam.StartsWith("\\") Then
                RetRes = True
            End If
        Else
            If Path.GetDirectoryName(ChkNam) = "" Then
                RetRes = True
            End If
        End If
        Return RetRes

    End Function
    ''' <summary>
    ''' Gathers the addresses of adapters that are not tunnel, loopback or PPP, skipping empty ones
    ''' and one fixed address string, then returns the lowest after sorting so the choice does not
    ''' depend on enumeration order. With no candidates, indexing the empty list throws and the
    ''' catch returns an empty string.
    ''' </summary>
    Public Function GetMacAddress() As String
        Dim MacAdd As String
        Dim MacAdd_s As List(Of String)
        Dim nic As NetworkInterface

        Try
            MacAdd_s = New List(Of String)
            For Each nic In NetworkInterface.GetAllNetworkInterfaces()
                Select Case nic.NetworkInterfaceType
                    Case NetworkInterfaceType.Tunnel,
                        NetworkInterfaceType.Loopback,
                        NetworkInterfaceType.Ppp
                        'skip local interfaces
                    Case Else
                        If nic.GetPhysicalAddress().ToString() <> String.Empty AndAlso _
                            nic.GetPhysicalAddress.ToString() <> "00000000000000E0" Then
                            MacAdd_s.Add(nic.GetPhysicalAddress().ToString())
                        End If
                End Select
            Next
            MacAdd_s.Sort()
            MacAdd = MacAdd_s(0)
        Catch ex As System.Exception
            MacAdd = String.Empty
        End Try
        Return MacAdd

    End Function
    ''' <summary>
    ''' IntPtr is 4 bytes in a 32-bit process and 8 in a 64-bit one, giving 32 or 64; this reflects
    ''' the running process, not the operating system.
    ''' </summary>
    Public Function SystemBits() As Integer
        Return Marshal.SizeOf(GetType(IntPtr)) * 8
    End Function
    ''' <summary>
    ''' Packs major and minor into Major + Minor / 10, so version 4.7 becomes 4.7.
    ''' </summary>
    Public Function ToSingle(SysVer As System.Version) As Single
        Return CSng(SysVer.Major + (SysVer.Minor / 10))
    End Function
End Module
