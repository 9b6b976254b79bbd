Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
''' <summary>
''' Checks the product license once per session and caches the outcome. SysLicValidate asks for a
''' code when no license file exists, saves it through SysLicSetCode, reads it back, decrypts it
''' with StrDecrypt (key built by GetHash), then checks a prefix, a version and the license kind. A
''' full license is also matched against the host product type; an evaluation license compares an
''' expiry with the time from DateTimeFromWeb. SysChk, ChkRes and SysVal hold the result, and
''' SysLicValReset clears them so the next call checks again. Each call then tests the requested
''' module bits against SysVal.
''' </summary>
Public Module AppLicense
  ''' <summary>
  ''' Set after the first full check so later calls skip file, prompt and network work until
  ''' SysLicValReset.
  ''' </summary>
  Private SysChk As Boolean = False
  Private ChkRes As Boolean = False
  ''' <summary>
  ''' Bit mask of licensed modules: 512 or six digits from the code for full licenses, 255 for
  ''' evaluation.
  ''' </summary>
  Private SysVal As Integer = 0
  Private LicFil As String = My.Application.Info.DirectoryPath & "/" & My.Application.Info.ProductName.ToLower & ".lic"
  ''' <summary>
  ''' Stores each character as a Single equal to its character code times 10000, so "T" (84) becomes
  ''' 840000; SysLicValidate reverses this with 0.0001. When ZcadPrj is defined nothing is written
  ''' and False is returned.
  ''' </summary>
  Public Function SysLicSetCode(ByVal PrcCod As String) As Boolean
    Dim RetVal As Boolean = False
#If Not ZcadPrj Then
    '... Make a Back-Up of the License File
    If Not Debugger.IsAttached AndAlso File.Exists(LicFil) Then
      Dim LicBak As String = LicFil & ".bak"
      ' Overwrite is allowed, so only the most recent backup is kept; no backup is made under the
      ' debugger.
      File.Copy(LicFil, LicBak, True)
      File.Delete(LicFil)
    End If
    '... Delete File if it Exists but is invalid
    File.Delete(LicFil)
    '... Write License File
    Using LicFilStr As New BinaryWriter(File.Open(LicFil, FileMode.CreateNew, FileAccess.Write))
      For I As Integer = 0 To PrcCod.Length - 1
        LicFilStr.Write(CSng(Asc(PrcCod.Substring(I, 1)) * 10000.0))
      Next
      LicFilStr.Close()
      RetVal = True
    End Using
#End If
    Return RetVal
  End Function
  ''' <summary>
  ''' ModVal is a module bit mask. The default 0 passes any valid license, since (SysVal And 0) = 0.
  ''' ModVal 4 passes with SysVal 255 but fails with 512, because 512 And 4 is 0.
  ''' </summary>
  Public Function SysLicValidate(Optional ByVal ModVal As Integer = 0) As Boolean
#If Not ZcadPrj Then
    If Not SysChk Then
      If VersionNum(ActEdt()) <= VersionMax(ActEdt()) Then
        If Not File.Exists(LicFil) Then
          ' An empty or wrong-length entry creates no file, so control reaches the "not found"
          ' message below.
          Dim UsrCod As String = InputWindow("" &
                                             "License Code:" & vbCrLf & vbCrLf &
                                             "Enter the 24 character license code.  Do" & vbCrLf &
                                             "not include quotation marks if the code" & vbCrLf &
                                             "was supplied enclosed in them." & vbCrLf,
                                             My.Application.Info.ProductName & " License", "")
          If SupExtStrings.IsValid(UsrCod) Then
            If UsrCod.Length = 24 Then
              If Not SysLicSetCode(UsrCod) Then
                MsgBox("Error Creating License File", MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
              End If
            Else
              MsgBox("The code entered was not 24 characters", MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
            End If
          End If
        End If
        If System.IO.File.Exists(LicFil) Then
          Dim LicCod As String = ""
          Using LicFilStr As BinaryReader = New BinaryReader(File.Open(LicFil, FileMode.Open, FileAccess.Read))
            ' Each Single takes four bytes, so a 24-character code gives a 96-byte file and a loop
            ' from 0 to 23.
            For I As Byte = 0 To CByte((LicFilStr.BaseStream.Length / 4) - 1)
              LicCod &= CType(Chr(CInt(LicFilStr.ReadSingle() * 0.0001)), String)
            Next
            LicFilStr.Close()
          End Using
          ' A failed decryption returns "", which fails the prefix test and leaves ChkRes False.
          LicCod = StrDecrypt(LicCod, "LICENSE_KEY_PLACEHOLDER")
          If LicCod.StartsWith("TP") Then
            Dim DecCha As String = DecimalCharacter()
            Dim VerMin As String = My.Application.Info.Version.Minor.ToString
            ' Characters 2 to 5 hold a version. With a period as the decimal character and running
            ' minor version 3, "1.0" becomes "1.3" before being compared with the running version.
            Dim ChkVer As String = StripLeadingZeros(LicCod.Substring(2, 4).Replace(".", DecCha)).Replace(".0", "." & VerMin)
            If SupExtStrings.ToSingle(ChkVer).Equals(SupGenSystem.ToSingle(My.Application.Info.Version)) Then
              ' Character 6 set to "F" marks a full license; any other value is treated as an
              ' evaluation license.
              If LicCod.Substring(6, 1) = "F" Then
                If LicCod.Substring(7, 6) = "991231" Then
                  SysVal = 512
                Else
                  SysVal = SupExtStrings.ToInteger(LicCod.Substring(7, 6))
                End If
                '... Standard Full License
                If LicCod.Length = 13 Then
                  ChkRes = True
                  '... Generic Full License
                ElseIf LicCod.Length = 14 Then
                  Dim LicTyp As String = LicCod.Substring(13)
                  If ProductType(ActEdt()) = SupExtEditor.ProductEnum.AutoCAD And LicTyp = "A" Then
                    ChkRes = True
                  ElseIf ProductType(ActEdt()) = SupExtEditor.ProductEnum.BricsCAD And LicTyp = "B" Then
                    ChkRes = True
                  ElseIf ProductType(ActEdt()) = SupExtEditor.ProductEnum.IntelliCAD And LicTyp = "I" Then
                    ChkRes = True
                  ElseIf LicTyp = "X" Then
                    ChkRes = True
                  End If
                End If
              Else
                '... Evaluation License
                Dim DatBeg As DateTime = DateTime.MinValue
                EchoString(ActEdt, "DS> Determining Date/Time from the Internet ...", True)
                ' Evaluation licenses need the network time; if it cannot be fetched, the license
                ' is refused.
                If DateTimeFromWeb(DatBeg) Then
                  ' Characters 7 to 12 are read as yymmdd with "20" prefixed, and the license ends
                  ' at noon of that day.
                  Dim DatEnd As New DateTime(CInt("20" & LicCod.Substring(7, 2)), CInt(LicCod.Substring(9, 2)), CInt(LicCod.Substring(11, 2)), 12, 0, 0)
                  If DatBeg <= DatEnd Then
                    EchoString(ActEdt(), "DS> " & My.Application.Info.ProductName & " Expires [" & DatEnd.ToString & "]", True)
                    ChkRes = True
                    SysVal = 255
                  Else
                    MsgBox(My.Application.Info.ProductName & " License Expired!", MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
                  End If
                Else
                  MsgBox("DateTimeFromWeb Failed!", MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
                End If
              End If
            End If
          End If
        Else
          MsgBox(My.Application.Info.ProductName & " License File Not Found!", MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
        End If
      Else
        MsgBox("Unsupported CAD Version", MsgBoxStyle.Critical, My.Application.Info.ProductName)
      End If
      ' Set even on failure, so the prompt and messages are not repeated until SysLicValReset.
      SysChk = True
    End If
#Else
      ' With ZcadPrj no check runs, and SysVal stays 0, so only ModVal 0 passes the bit test.
      ChkRes = True
#End If
    If ChkRes Then
      If (SysVal And ModVal) = ModVal Then
        Return ChkRes
      Else
        EchoString(ActEdt, "DS> " & My.Application.Info.ProductName & " Module Not Licensed!", True)
        Return False
      End If
    Else
      EchoString(ActEdt, "DS> " & My.Application.Info.ProductName & " License Verification Failed!", True)
      Return ChkRes
    End If
  End Function
  Public Sub SysLicValReset()
    SysChk = False
    ChkRes = False
    SysVal = 0
  End Sub
  ''' <summary>
  ''' Expects 14 digits in yyyyMMddHHmmss form between the body tags. Any exception, from the
  ''' network, missing tags or short or non-numeric text, returns False and leaves CurDat unchanged.
  ''' </summary>
  Public Function DateTimeFromWeb(ByRef CurDat As DateTime) As Boolean
    Dim RetVal As Boolean = False
    Try
      Dim WebReq As HttpWebRequest = CType(WebRequest.Create("http://www.vendor.example/datetime.aspx"), HttpWebRequest)
      ' Allows five times the default request timeout.
      WebReq.Timeout = WebReq.Timeout * 5
      Dim DatStr As Stream = CType(WebReq.GetResponse, HttpWebResponse).GetResponseStream
      Dim RdrStr As StreamReader = New StreamReader(DatStr, Encoding.ASCII)
      Dim DatHtm As String = RdrStr.ReadToEnd()
      Dim PosDatBeg As Integer = DatHtm.IndexOf("<body>")
      Dim PosDatEnd As Integer = DatHtm.IndexOf("</body>")
      ' Adding 6 skips the "<body>" tag itself.
      Dim DatBeg As String = DatHtm.Substring(PosDatBeg + 6, PosDatEnd - PosDatBeg - 6)
      DatBeg = DatBeg.Replace(vbCrLf, "").Replace(vbTab, "").Trim
      Dim yr As String = DatBeg.Substring(0, 4)
      Dim mo As String = DatBeg.Substring(4, 2)
      Dim dy As String = DatBeg.Substring(6, 2)
      Dim hr As String = DatBeg.Substring(8, 2)
      Dim mi As String = DatBeg.Substring(10, 2)
      Dim sc As String = DatBeg.Substring(12, 2)
      CurDat = New DateTime(CInt(yr), CInt(mo), CInt(dy), CInt(hr), CInt(mi), CInt(sc))
      RetVal = True
    Catch ex As Exception
    End Try
    Return RetVal
  End Function
  ''' <summary>
  ''' The key is the UTF-8 bytes of GetHash's 32-character hex string, giving 32 bytes. The input
  ''' must be Base64, and any failure returns "".
  ''' </summary>
  Private Function StrDecrypt(ByVal EncStr As String, ByVal KeyStr As String) As String
    Try
      '... Declare a UTF8Encoding object so we may use the GetBytes
      '...  method to transform the plain text key into the bytes
      '...  that Rijndael can use.
      Dim UTF8 As System.Text.UTF8Encoding = New System.Text.UTF8Encoding
      Dim tmpKey() As Byte = UTF8.GetBytes(GetHash(KeyStr))
      Dim rgbIV() As Byte = New Byte() {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
      Dim inputEnc() As Byte = System.Convert.FromBase64String(EncStr)
      ' Sized to the ciphertext, which is never shorter than the text; unused trailing bytes stay
      ' zero and are stripped by the vbNullChar replace.
      Dim tmp(inputEnc.Length - 1) As Byte
      '... We are now ready to begin the decryption process.
      Dim rjm As New System.Security.Cryptography.RijndaelManaged
      Dim msDS As System.IO.MemoryStream = New MemoryStream(inputEnc)
      Dim transformEncrypt As ICryptoTransform = rjm.CreateDecryptor(tmpKey, rgbIV)
      Dim csDS As CryptoStream = New CryptoStream(msDS, transformEncrypt, CryptoStreamMode.Read)
      '... Read the decrypted data out of the crypto stream
      '...  and place it into the temporary array.
      csDS.Read(tmp, 0, tmp.Length)
      msDS.Close()
      csDS.Close()
      '... Convert the array to a string, return to the caller.
      Return System.Text.Encoding.UTF8.GetString(tmp).Replace(vbNullChar, "")
    Catch
      Return ""
    End Try
  End Function
  ''' <summary>
  ''' Returns the MD5 digest as uppercase hex without dashes, so "0A-FF" becomes "0AFF". Returns ""
  ''' on failure.
  ''' </summary>
  Private Function GetHash(ByVal plainText As String) As String
    Try
      Dim bSrc As Byte() = System.Text.Encoding.UTF8.GetBytes(plainText)
      Dim hash As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
      Dim bDest As Byte() = hash.ComputeHash(bSrc)
      Return Replace(BitConverter.ToString(bDest), "-", "")
    Catch
      Return ""
    End Try
  End Function
End Module
