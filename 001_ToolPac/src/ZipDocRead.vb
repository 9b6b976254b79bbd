' Reads the plain text of a DOCX or ODT package and returns it with "\P" after each paragraph. The
' constructor opens the zip archive and loads the main XML part into the shared XmlDoc.
' GetMtextStr then walks that document's paragraphs. For ODT it also reads styles.xml from the
' still-open archive, so it must run before Dispose. ODT list paragraphs get one tab per nesting
' level, plus the level's format code and suffix.
Imports System.IO
Imports System.Xml
Public Class ZipDocRead
  ''' <summary>
  ''' Collects the output text and is cleared at the start of each GetMtextStr call.
  ''' </summary>
  Dim RetStr As String = ""
  Dim CurFil As String = ""
  Dim CurZip As Ionic.Zip.ZipFile = Nothing
  Dim XmlDoc As New XmlDocument
  ''' <summary>
  ''' Bound to XmlDoc's name table; GetMtextStr adds the prefixes it needs on each call.
  ''' </summary>
  Dim XmlNsm As New XmlNamespaceManager(XmlDoc.NameTable)

  ''' <summary>
  ''' Format code and suffix of one level of one ODT list style.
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

  Public Function GetMtextStr(RngNam As String) As String
    RetStr = ""
    Select Case Path.GetExtension(CurFil).ToUpper
      Case ".DOCX"
        XmlNsm.AddNamespace("w", "http://schemas.openxmlformats.org/wordprocessingml/2006/main")
        Dim XmlNodLst As XmlNodeList = XmlDoc.SelectNodes("/w:document/w:body/w:p", XmlNsm)
        For Each TmpNod As XmlNode In XmlNodLst
          ' Only direct w:p children of w:body are read, so text nested inside other body elements
          ' is not included.
          RetStr &= TmpNod.InnerText & "\P"
        Next

      Case ".ODT"
        Dim LstStl As String = ""
        XmlNsm.AddNamespace("office", "urn:oasis:names:tc:opendocument:xmlns:office:1.0")
        XmlNsm.AddNamespace("text", "urn:oasis:names:tc:opendocument:xmlns:text:1.0")
        Dim DicLstStl As New Dictionary(Of String, OdtListStyle)
        ' These are the automatic list styles held in content.xml.
        Dim ElmLstLst As New List(Of XmlNode)(XmlDoc.DocumentElement.GetElementsByTagName("text:list-style").Cast(Of XmlNode))
        ' Named list styles are kept in styles.xml, beside the automatic ones of content.xml.
        Dim StlEnt As Ionic.Zip.ZipEntry = CurZip("styles.xml")
        If StlEnt IsNot Nothing Then
          Dim StlDoc As New XmlDocument
          Using StlStrm As Stream = StlEnt.OpenReader()
            StlDoc.Load(StlStrm)
          End Using
          For Each StlNod As XmlElement In StlDoc.DocumentElement.GetElementsByTagName("office:styles")
            ElmLstLst.AddRange(StlNod.GetElementsByTagName("text:list-style").Cast(Of XmlNode))
          Next
        End If
        For Each LstNod As XmlNode In ElmLstLst
          Dim LstStlNam As String = LstNod.Attributes("style:name").InnerText
          For Each LvlNod As XmlNode In LstNod
            ' Each level starts empty, so a level without a format or suffix shows none.
            Dim OdtFmt As New OdtListStyle With {.FmtChr = "", .SufStr = ""}
            Dim StrLvlNo As String = LvlNod.Attributes("text:level").InnerText
            Dim FmtAtt As XmlAttribute = LvlNod.Attributes("style:num-format")
            If FmtAtt IsNot Nothing Then OdtFmt.FmtChr = FmtAtt.InnerText
            Dim SufAtt As XmlAttribute = LvlNod.Attributes("style:num-suffix")
            If SufAtt IsNot Nothing Then OdtFmt.SufStr = SufAtt.InnerText
            ' The key joins style name and level, for example "L1:2"; Add throws if the same key
            ' occurs twice, as when both files define one style name.
            DicLstStl.Add(LstStlNam & ":" & StrLvlNo, OdtFmt)
          Next
        Next
        Dim OdtParLst As XmlNodeList = XmlDoc.DocumentElement.GetElementsByTagName("text:p")
        For Each ParNod As XmlNode In OdtParLst
          Dim PrnNod As XmlNode = ParNod.ParentNode
          ' A parent named "text" (office:text) marks a top-level paragraph; paragraphs under
          ' other parents are skipped.
          If PrnNod.LocalName = "text" Then
            RetStr &= ParNod.InnerText & "\P"
          ElseIf PrnNod.LocalName = "list-item" Then
            Dim OutLvl As Integer = 1
            ' Climbs to the nearest text:list that has a style name, counting list-items passed.
            ' For p in list-item in unstyled list in list-item in list L1, the unstyled list is
            ' skipped without counting, so OutLvl ends at 2 and the key is "L1:2".
            Do
              PrnNod = PrnNod.ParentNode
              If PrnNod Is Nothing Then
                LstStl = ""
                Exit Do
              End If
              If PrnNod.LocalName = "list" Then
                If PrnNod.Attributes("text:style-name") Is Nothing Then Continue Do
                LstStl = PrnNod.Attributes("text:style-name").InnerText
                Exit Do
              End If
              OutLvl += 1
            Loop
            If ParNod.InnerText.Length > 0 Then
              ' With no styled list the prefix is empty; otherwise a level missing from the
              ' dictionary throws KeyNotFoundException.
              Dim LstFmtVal As OdtListStyle = If(PrnNod Is Nothing, New OdtListStyle With {.FmtChr = "", .SufStr = ""}, DicLstStl(LstStl & ":" & OutLvl))
              ' The format code itself is written, not a running number. Level 2 with format "1"
              ' and suffix "." gives a tab, then "1.", then a tab, then the text.
              RetStr &= StrDup(OutLvl - 1, vbTab) & LstFmtVal.FmtChr & LstFmtVal.SufStr & vbTab & ParNod.InnerText & "\P"
              If ParNod.InnerText.Length > 40 Then
                ' Echoes the style key and at most 40 characters of the paragraph.
                EchoString(ActEdt, vbCrLf & LstStl & ":" & OutLvl & " > " & ParNod.InnerText.Substring(0, 40), True)
              Else
                EchoString(ActEdt, vbCrLf & LstStl & ":" & OutLvl & " > " & ParNod.InnerText, True)
              End If
            Else
              ' An empty list paragraph still ends with a paragraph break.
              RetStr &= "\P"
            End If
          End If
        Next

    End Select
    Return RetStr
  End Function
  Public Sub New(FilNam As String)
    CurFil = FilNam
    CurZip = Ionic.Zip.ZipFile.Read(FilNam)
    ' If finding or loading the part fails, the archive is disposed before the exception is
    ' rethrown.
    Try
      Dim ZipFrm As String = ""
      Select Case Path.GetExtension(FilNam).ToUpper
        Case ".DOCX"
          ZipFrm = "\word\document.xml"
        Case ".ODT"
          ZipFrm = "content.xml"
      End Select
      Dim ZipEnt As Ionic.Zip.ZipEntry = CurZip(ZipFrm)
      Dim TmpStrm As Stream = New MemoryStream
      ZipEnt.Extract(TmpStrm)
      ' Extract leaves the position at the end of the stream, so it is rewound before Load.
      TmpStrm.Seek(0, SeekOrigin.Begin)
      XmlDoc.Load(TmpStrm)
    Catch
      CurZip.Dispose()
      CurZip = Nothing
      Throw
    End Try
  End Sub

End Class
