' Reads a DOCX or ODT archive and flattens its paragraphs into one string, ending each paragraph
' with "\P". The constructor opens the zip, picks the main XML entry by file extension and loads
' it into XmlDoc. GetMtextStr walks that document; for ODT it also reads styles.xml from the
' still-open zip to find list number formats and indent levels. Dispose releases the zip and drops
' the document, so the object can't be used afterwards.
Imports Ionic.Zip

Imports System.IO
Imports System.Xml

Public Class ZipDocRead

  ''' <summary>
  ''' RetStr is cleared at the start of each GetMtextStr call, so results don't carry over between
  ''' calls.
  ''' </summary>
  Private RetStr As String = ""
  Private CurFil As String = ""
  Private CurZip As Ionic.Zip.ZipFile = Nothing
  Private XmlDoc As New System.Xml.XmlDocument
  Private XmlNsm As New XmlNamespaceManager(XmlDoc.NameTable)

  ''' <summary>
  ''' Holds one list level's raw num-format and num-suffix values, keyed in LstDic as style name,
  ''' colon and level.
  ''' </summary>
  Private Structure OdtListStyle
    Dim SufStr As String
    Dim FmtChr As String
  End Structure

  Public Sub Dispose()
    CurZip.Dispose()
    CurZip = Nothing
    XmlDoc = Nothing
  End Sub

  ''' <summary>
  ''' Any extension other than DOCX or ODT returns an empty string.
  ''' </summary>
  Public Function GetMtextStr(ByVal RngNam As String) As String
    RetStr = ""
    Select Case Path.GetExtension(CurFil).ToUpper()
      Case ".DOCX"
        XmlNsm.AddNamespace("w", "http://schemas.openxmlformats.org/wordprocessingml/2006/main")
        Dim nl As XmlNodeList = XmlDoc.SelectNodes("/w:document/w:body/w:p", XmlNsm)
        For Each node As XmlNode In nl
          ' Every w:p adds a "\P", including empty paragraphs.
          RetStr += node.InnerText + "\P"
        Next
      Case ".ODT"
        Dim sListNam As String = ""
        XmlNsm.AddNamespace("office", "urn:oasis:names:tc:opendocument:xmlns:office:1.0")
        XmlNsm.AddNamespace("text", "urn:oasis:names:tc:opendocument:xmlns:text:1.0")
        Dim LstDic As New Dictionary(Of String, OdtListStyle)
        Dim LstStyLst As New List(Of XmlNode)
        ' The list styles found here come from the document loaded into XmlDoc, which is
        ' content.xml for ODT.
        For Each LstStyNod As XmlNode In XmlDoc.DocumentElement.GetElementsByTagName("text:list-style")
          LstStyLst.Add(LstStyNod)
        Next
        ' Named list styles live in styles.xml rather than among the automatic styles.
        Dim StyEnt As Ionic.Zip.ZipEntry = CurZip("styles.xml")
        If StyEnt IsNot Nothing Then
          Dim StyStm As New MemoryStream()
          StyEnt.Extract(StyStm)
          ' Rewinding is needed because Extract leaves the stream at its end, and Load would then
          ' read nothing.
          StyStm.Seek(0, SeekOrigin.Begin)
          Dim StyDoc As New System.Xml.XmlDocument
          StyDoc.Load(StyStm)
          For Each LstStyNod As XmlNode In StyDoc.DocumentElement.GetElementsByTagName("text:list-style")
            LstStyLst.Add(LstStyNod)
          Next
        End If
        For Each LstStyNod As XmlNode In LstStyLst
          Dim LvlSty As OdtListStyle
          ' A style "L1" with a level 2 child is stored under "L1:2".
          Dim StyNam As String = LstStyNod.Attributes("style:name").InnerText
          For Each LvlNod As XmlNode In LstStyNod
            LvlSty.FmtChr = ""
            LvlSty.SufStr = ""
            Dim LvlNum As String = LvlNod.Attributes("text:level").InnerText
            Dim FmtAtt As XmlAttribute = LvlNod.Attributes("style:num-format")
            If FmtAtt IsNot Nothing Then LvlSty.FmtChr = FmtAtt.InnerText
            Dim SufAtt As XmlAttribute = LvlNod.Attributes("style:num-suffix")
            If SufAtt IsNot Nothing Then LvlSty.SufStr = SufAtt.InnerText
            ' LvlSty is reset per level, so a level without num-format or num-suffix gets empty
            ' values. A repeated style name and level throws.
            LstDic.Add(StyNam + ":" + LvlNum, LvlSty)
          Next
        Next
        ' Only paragraphs whose parent is office:text or a list-item are output; paragraphs
        ' elsewhere, such as in tables, are skipped.
        Dim nl As XmlNodeList = XmlDoc.DocumentElement.GetElementsByTagName("text:p")
        For Each node As XmlNode In nl
          Dim PrtTag As XmlNode = node.ParentNode
          If PrtTag.LocalName = "text" Then
            RetStr += node.InnerText + "\P"
          ElseIf PrtTag.LocalName = "list-item" Then
            ' Each ancestor passed below the list-item adds one level unless it is an unnamed
            ' list. If only the outer list is named, list/list-item/list gives level 2. If the
            ' first list has a style name, the level is 1.
            Dim AscLvl As Integer = 1
            Do
              PrtTag = PrtTag.ParentNode
              If PrtTag Is Nothing Then
                sListNam = ""
                Exit Do
              End If
              If PrtTag.LocalName = "list" Then
                If PrtTag.Attributes("text:style-name") Is Nothing Then Continue Do
                sListNam = PrtTag.Attributes("text:style-name").InnerText
                Exit Do
              End If
              AscLvl += 1
            Loop
            If node.InnerText.Length > 0 Then
              ' For a named list, throws KeyNotFoundException unless that style and level were collected above.
              Dim LstLvlDat As New OdtListStyle
              If sListNam <> "" Then LstLvlDat = LstDic.Item(sListNam + ":" + CStr(AscLvl))
              ' At level 2 with format "1" and suffix ".", this appends a tab, "1.", a tab, the
              ' text and "\P". The format value is copied as is; no number is counted.
              RetStr += StrDup(AscLvl - 1, vbTab) + LstLvlDat.FmtChr + LstLvlDat.SufStr + vbTab + node.InnerText + "\P"
              ' Only the first 40 characters are echoed.
              If node.InnerText.Length > 40 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbCrLf + sListNam + ":" + CStr(AscLvl) + " > " + node.InnerText.Substring(0, 40), True)
              Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbCrLf + sListNam + ":" + CStr(AscLvl) + " > " + node.InnerText, True)
              End If
            Else
              ' An empty list item still ends a paragraph.
              RetStr += "\P"
            End If
          End If
        Next
    End Select
    Return RetStr
  End Function

  Public Sub New(ByVal FilNam As String)
    CurFil = FilNam
    CurZip = Ionic.Zip.ZipFile.Read(FilNam)
    Try
      Dim EntNam As String = ""
      Dim curStream As Stream
      Select Case Path.GetExtension(FilNam).ToUpper()
        Case ".DOCX"
          EntNam = "\word\document.xml"
        Case ".ODT"
          EntNam = "content.xml"
      End Select
      Dim entry As Ionic.Zip.ZipEntry = CurZip(EntNam)
      curStream = New MemoryStream()
      ' If no entry matches EntNam, this step fails and the catch below runs.
      entry.Extract(curStream)
      curStream.Seek(0, SeekOrigin.Begin)
      XmlDoc.Load(curStream)
    Catch
      ' Closes the zip before rethrowing, so a failed load keeps no archive open, and the caller
      ' still gets the original exception.
      CurZip.Dispose()
      CurZip = Nothing
      Throw
    End Try
  End Sub

End Class
