' Adds four editor commands for an AutoCAD drawing. One converts a typed number between the
' drawing's insertion units and a remembered alternate unit. One lists the extended-data
' application names on selected objects. One imports points from a delimited text file, and one
' exports a selection to an SVG file. All of them work on the active editor and database through
' shared helpers for prompting, echoing and registry settings, and the import and export commands
' drive a progress meter through ProgressInit, ProgressBump and ProgressStop. The alternate unit
' and the SVG scale factor persist in the registry under the ToolPac key, and the export scales
' entities inside a transaction it then aborts.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.IO
Imports System.Math

Public Module MiscCmdUtils

  ''' <summary>
  ''' Multiplies a number typed by the user by the factor UnitScale gives between the alternate and
  ''' current units, then feeds the result to the editor; the Change keyword instead lets the user
  ''' pick and store a new alternate unit.
  ''' </summary>
  Public Sub AltUnits()

    SetCommandHelp(ActEdt, "")

    'Current Insertion Units
    Dim IsysNow As Integer

    ' INSUNITS of the active database; 0 means unitless, so no factor can be formed and only the
    ' notice in the Else branch is shown.
    IsysNow = ActDbs.Insunits

    If IsysNow <> 0 Then

      ' Default alternate when none is stored: meters for a drawing whose INSUNITS is 2, feet for
      ' every other unit. IIf returns Object, which is narrowed back to Integer implicitly.
      Dim IsysDef As Integer = IIf(IsysNow = 2, UnitsValue.Meters,
                                                UnitsValue.Feet)

      ' A previously chosen alternate stored in the registry takes precedence over this default.
      Dim IsysAlt As Integer = RegGetValue("ToolPac", "GenAltUni", "AltSys", IsysDef)

      Dim Scale As Double = UnitScale(IsysAlt, IsysNow)

      EchoString(ActEdt, "> Current" & " (" & UnitName(IsysNow) & ")," _
                          & " Alternate" & " (" & UnitName(IsysAlt) & ")," _
                          & " Scale" & " (" & Scale.ToString & ")", True)


      Dim promptDouble As New PromptDoubleOptions(vbLf & "> Alternate Value:")
      promptDouble.Keywords.Add("Change")

      Dim resultDouble As PromptDoubleResult = ActEdt.GetDouble(promptDouble)

      If resultDouble.Status = PromptStatus.OK Then
        ' The typed value times the factor, returned as a string; e.g. with a factor of 0.5 an
        ' input of 12 yields 6.
        Dim AltNumber As String = MultiplyBy(resultDouble.Value, Scale)

        ' The converted number is fed to the editor as typed input ending in a carriage return.
        SendCommand(ActEdt, AltNumber & vbCr, False, True, True)

      ElseIf resultDouble.Status = PromptStatus.Keyword Then

        ' Keys become the menu entries; values are left empty. Each unit number occurs once, so no
        ' key is added twice.
        Dim Units As New Dictionary(Of String, String)

        For i As Integer = UnitMin() To UnitMax()
          ' Unitless (0) and the current unit are left out, so this menu cannot make the alternate
          ' equal the current unit.
          If i <> 0 And i <> IsysNow Then
            Units.Add(i.ToString & ". " & UnitName(i), "")
          End If
        Next

        Dim UnitSelection As String = SelectItem("Alternate Unit", Units, False)

        ' When IsValid rejects the selection, nothing is changed or stored.
        If IsValid(UnitSelection) Then
          ' The unit number is the text before the first dot of an entry built as number & ". " &
          ' name, e.g. "6" from an entry starting "6.", converted implicitly to Integer.
          IsysAlt = UnitSelection.Substring(0, UnitSelection.IndexOf("."))
          Scale = UnitScale(IsysAlt, IsysNow)

          EchoString(ActEdt, "> Current" & " (" & UnitName(IsysNow) & ")," _
                            & " Alternate" & " (" & UnitName(IsysAlt) & ")," _
                            & " Scale" & " (" & Scale.ToString & ")", True)

          ' Only the choice is stored; no value is converted in this branch, so the user runs the
          ' command again to convert.
          RegPutValue("ToolPac", "GenAltUni", "AltSys", IsysAlt)
        End If

      End If

    Else
      EchoString(ActEdt, vbLf & "> Current Drawing is Unitless (INSUNITS=0) !!!", True)
    End If

  End Sub

  ''' <summary>
  ''' For each selected object, prints the registered application names under which it carries
  ''' extended data.
  ''' </summary>
  Public Sub AppIdList()

    ' A filter on DXF group 0 (entity type) with the wildcard * accepts any entity type.
    Dim vtRbTypes(0) As Int16 : vtRbTypes(0) = 0
    Dim vtRbValues(0) As String : vtRbValues(0) = "*"

    'Solicit user for set
    Dim oSelSet As List(Of Long) = PmtGetSelection("> Select Objects ...", vtRbTypes, vtRbValues)

    ' Nothing at all is printed when the selection holds no objects.
    If oSelSet.Count > 0 Then
      EchoString(ActEdt, StrDup(40, "-"), True)

      For Each EntId As Long In oSelSet
        Dim Apps As List(Of String) = ObjXdataNamesX(EntId)

        ' Objects without extended data get a one-line notice instead of a header and name block.
        If Apps.Count > 0 Then
          EchoString(ActEdt, "ObjectID " & EntId.ToString, True)

          For Each APP As String In Apps
            EchoString(ActEdt, APP, True)
          Next

          EchoString(ActEdt, StrDup(40, "-"), True)

        Else
          EchoString(ActEdt, "> Object has no extended entity data", True)
        End If
      Next
    End If

  End Sub

  ''' <summary>
  ''' Reads one point per line from a text file and adds a DBPoint to model space for each line that
  ''' yields exactly three fields; the chosen dialog filter also fixes the delimiter and the
  ''' coordinate order.
  ''' </summary>
  Public Sub PointFile()

    'Solicit to Select File
    Dim FileSelFrm As New OpenFileDialog()
    Dim FileInLine As String
    Dim CrtPercent, LstPercent As Integer
    Dim xx, yy, zz As Double

    With FileSelFrm
      ' Four filters cover the same extensions. The 1-based FilterIndex of the chosen one later
      ' selects comma (1, 3) or whitespace (2, 4) separation, and X,Y (1, 2) or Y,X (3, 4) order.
      .Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|Ascii X Y Z File|*.asc;*.csv;*.txt|" _
                & "Ascii Y,X,Z File|*.asc;*.csv;*.txt|Ascii Y X Z File|*.asc;*.csv;*.txt"
      .Title = "Select Data File"

      'Solicit to Select File
      If .ShowDialog() = DialogResult.OK Then
        Dim RefUp As Vector3d = New Vector3d(0.0#, 0.0#, 1.0#)
        Dim ImgFileName As String = .FileName

        ' 100 steps, one per percent of the file read.
        ProgressInit(ActEdt, "Reading: ", 100)

        With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
          Using Tx As Transaction = .TransactionManager.StartTransaction

            'Obtain a reference to current active Model Space
            Dim ObjModelSpaceRec As BlockTableRecord
            ' The block table is opened for read only to look up the model space record ID, which
            ' is then opened for write so points can be appended.
            Dim ObjModelSpaceId As ObjectId = .BlockTableId
            ObjModelSpaceId = CType(ObjModelSpaceId.GetObject(OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace)
            ObjModelSpaceRec = CType(ObjModelSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)

            'Open file for reading
            Using objReader As New StreamReader(ImgFileName, System.Text.Encoding.Default)

              With objReader
                ' Peek returns -1 at end of stream, which ends the loop.
                Do While .Peek() >= 0

                  'Read line from file
                  FileInLine = .ReadLine

                  Dim ItmList As New List(Of String)

                  'fil the list with substrings
                  Select Case FileSelFrm.FilterIndex
                    Case 1, 3 : ItmList.AddRange(FileInLine.Split(CChar(",")))
                    Case 2, 4

                      ' Tabs become spaces and runs of spaces shrink to one, so "1.5<tab> 2.0
                      ' 3.25" becomes "1.5 2.0 3.25" and splits into three fields.
                      FileInLine = FileInLine.Replace(vbTab, " ")
                      Do Until FileInLine.Contains("  ") = False
                        FileInLine = FileInLine.Replace("  ", " ")
                      Loop

                      ItmList.AddRange(FileInLine.Split(CChar(" ")))

                  End Select

                  ' Blank lines and lines with more or fewer fields are skipped without notice.
                  If ItmList.Count = 3 Then

                    'Do Load File Database
                    Select Case FileSelFrm.FilterIndex
                      ' Fields are strings converted implicitly to Double under the current
                      ' culture. A non-numeric field here throws, and the transaction is then
                      ' disposed uncommitted, so no points from the file are kept.
                      Case 1, 2 : yy = ItmList(1) : xx = ItmList(0)
                      Case 3, 4 : yy = ItmList(0) : xx = ItmList(1)
                    End Select

                    zz = ItmList(2)

                    Using oDbPoint As New DBPoint(New Point3d(xx, yy, zz))
                      ' Layer, color and other properties come from the database's current
                      ' settings.
                      oDbPoint.SetDatabaseDefaults()

                      'Point
                      ObjModelSpaceRec.AppendEntity(oDbPoint)
                      ' Registers the new point with the transaction so it is saved when the
                      ' transaction commits.
                      Tx.AddNewlyCreatedDBObject(oDbPoint, True)

                    End Using

                  End If 'itmlst.count=3

                  'Bump Progress Meter
                  CrtPercent = CInt(.BaseStream.Position / .BaseStream.Length * 100.0)
                  ' Position counts bytes the reader has buffered rather than consumed, so the
                  ' percentage rises in jumps; e.g. 4 KB buffered of a 40 KB file gives 10.
                  ' Bumping only on an increase keeps the meter to about 100 steps.
                  If CrtPercent > LstPercent Then
                    ProgressBump(ActEdt)
                    LstPercent = CrtPercent
                  End If


                Loop

                'Close file
                .Close()

              End With

            End Using

            ' The commit happens only after the whole file is read, so all points appear together.
            Tx.Commit()

          End Using

        End With 'tx

        ProgressStop(ActEdt)

      End If 'showdialog

    End With 'filedlg

  End Sub

  ''' <summary>
  ''' Writes the selected entities to an SVG 1.1 file, optionally scaled by a user factor. Blocks
  ''' and text become grouped polylines, bulged polylines become paths, and other curves become
  ''' point lists.
  ''' </summary>
  Public Sub SvgExport()
    'http://www.w3.org/TR/SVG11/shapes.html#PointsAttribute
    'http://www.w3.org/TR/SVG11/geometry.html#VertexCoordinates

    ' Scalable Vector Graphics (SVG 1.1)
    '-----------------------------------------------------------
    'https://en.wikipedia.org/wiki/Scalable_Vector_Graphics

    Dim vtRbTypes(0) As Short
    Dim vtRbValues(0) As String

    vtRbTypes(0) = 0
    ' Entity-type filter on DXF group 0. LWPOLYLINE entities surface as the .NET Polyline class,
    ' whereas POLYLINE (Polyline2d/Polyline3d) and MLINE have no Case of their own below.
    vtRbValues(0) = "ARC,CIRCLE,ELLIPSE,INSERT,LINE,LWPOLYLINE,MLINE,MTEXT,POINT," _
                     & "POLYLINE,SOLID,SPLINE,TEXT"

    'Solicit user for set
    Dim PmtSSG As PromptSelectionResult

    PmtSSG = PmtGetDBSelection("", vtRbTypes, vtRbValues)

    If PmtSSG.Status = PromptStatus.OK Then

      Dim pdo As New PromptDoubleOptions(vbCrLf & "> Scale Factor:")

      ' The last used scale factor is offered as the default.
      pdo.DefaultValue = CDbl(RegGetValue("ToolPac", "ExpSvgFil", "SclFac", 1.0#))

      Dim pdr As PromptDoubleResult = ActEdt.GetDouble(pdo)

      If pdr.Status = PromptStatus.OK Then

        'http://forums.autodesk.com/t5/net/change-filter-for-savefiledialog/td-p/4910963
        Using sfdlg As New SaveFileDialog()
          With sfdlg
            .Filter = "Scalable Vector Graphics (*.svg)|*.svg"
            .Title = "Specify Graphics File"

            'No forced overwrite warning under .NET 4.0 while debugging
            'https://www.theswamp.org/index.php?topic=36980.0
            If Debugger.IsAttached Then
              .OverwritePrompt = False
              .FileName = "D:\Temp\Test.svg"
            End If

            ' The proposed output is the drawing's folder plus its name with .svg. The next two
            ' lines split it into the directory (everything before the last backslash) and the
            ' bare name, and the dialog supplies the extension from the filter.
            Dim TrgPath As String = DwgPath() & "\" & FileNameNoExt(ActDwgFile) & ".svg"

            .InitialDirectory() = Left(TrgPath, InStrRev(TrgPath, "\") - 1)
            .FileName = FileNameNoExt(TrgPath)

            If .ShowDialog() = DialogResult.OK Then
              ' The factor is remembered only once a target file has been chosen.
              RegPutValue("ToolPac", "ExpSvgFil", "SclFac", pdr.Value)

              ' The False argument overwrites an existing file instead of appending.
              Using SvgWriter As New StreamWriter(.FileName, False, System.Text.Encoding.Default)

                Dim doctxt As String

                Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction

                  ' The union of the geometric extents of every selected entity defines the
                  ' exported area.
                  Dim ModInt As Extents3d = New Extents3d

                  For Each objId As ObjectId In PmtSSG.Value.GetObjectIds
                    Dim dblEnt As Entity
                    dblEnt = Tx.GetObject(objId, OpenMode.ForWrite, False)

                    ModInt.AddExtents(dblEnt.GeometricExtents)
                  Next

                  ' With a factor other than 1, each entity is scaled about the lower-left extents
                  ' corner, which stays fixed, and the extents are rebuilt from the scaled shapes;
                  ' e.g. factor 2 about (10,5) moves (12,5) to (14,5).
                  If pdr.Value <> 1.0# Then
                    Dim basePoint As Point3d = ModInt.MinPoint

                    ModInt = New Extents3d
                    For Each objId As ObjectId In PmtSSG.Value.GetObjectIds
                      Dim dblEnt As Entity
                      dblEnt = Tx.GetObject(objId, OpenMode.ForWrite)

                      dblEnt.TransformBy(Matrix3d.Scaling(pdr.Value, basePoint))
                      ModInt.AddExtents(dblEnt.GeometricExtents)
                    Next
                  End If

                  Dim ViewBoxPort As String = "viewBox='"
                  ModInt = ScaledBy(ModInt, 1.0#)

                  ' The viewBox starts at 0 0 and spans the extents' width and height; e.g.
                  ' extents (10,5)-(110,55) give "0 0 100.000 50.000". Element coordinates below
                  ' are computed by RelativeX and RelativeY from these same extents.
                  ViewBoxPort &= "0 0 " _
                                 & (ModInt.MaxPoint.X - ModInt.MinPoint.X).ToString("F3") & " " _
                                 & (ModInt.MaxPoint.Y - ModInt.MinPoint.Y).ToString("F3") & "'"

                  Dim ModLst As New List(Of ObjectId)
                  For Each objId As ObjectId In PmtSSG.Value.GetObjectIds
                    ModLst.Add(objId)

                  Next
                  ' SVG paints later elements over earlier ones, so reversing the selection order
                  ' puts the first selected entity on top.
                  ModLst.Reverse()

                  ' Point markers are circles whose radius is half of PDSIZE times the scale
                  ' factor; e.g. PDSIZE 2 at factor 3 gives radius 3.
                  Dim PSDispSize As Double = CDbl(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("PDSIZE")) * 0.5 * pdr.Value

                  SvgWriter.WriteLine("<?xml version='1.0' encoding='UTF-8' ?>")
                  SvgWriter.WriteLine("<svg xmlns='http://www.w3.org/2000/svg' version='1.1' " & ViewBoxPort & ">")

                  ' One step per selected entity, matched by the ProgressBump at the end of each
                  ' loop pass.
                  ProgressInit(ActEdt, "Processing:", PmtSSG.Value.GetObjectIds.Length)

                  For Each EntId As ObjectId In ModLst
                    ' Geometry read here already reflects the scaling above, because that scaling
                    ' took place in this same transaction.
                    Dim curEnt As Entity = Tx.GetObject(EntId, OpenMode.ForWrite, False)
                    Dim htmlRGB As String = ToHtmlRGB(TrueColor(curEnt))

                    ' Dispatch is on the exact runtime class name, so a subclass of one of these
                    ' types falls to Case Else.
                    Select Case curEnt.GetType.Name
                      Case "Arc" : With CType(curEnt, Arc)
                          doctxt = "<path d='"

                          doctxt &= "M " & RelativeX(ModInt, .StartPoint).ToString("F3")
                          doctxt &= " " & RelativeY(ModInt, .StartPoint).ToString("F3") & " "

                          doctxt &= "A " & .Radius.ToString("F3") & " "
                          doctxt &= .Radius.ToString("F3") & " "
                          ' The large-arc flag is 1 when the arc sweeps more than 180 degrees, as
                          ' a 270-degree arc does; the sweep flag is always 0. The radius comes
                          ' from the already scaled entity, so it is not multiplied again.
                          doctxt &= "0 " & CStr(IIf(.TotalAngle > PI, "1 ", "0 ")) & "0 " & RelativeX(ModInt, .EndPoint).ToString("F3") & " "
                          doctxt &= RelativeY(ModInt, .EndPoint).ToString("F3")

                          doctxt &= "' stroke='" & htmlRGB & "' stroke-width='1' fill='none' />"
                          ' Attributes are built with single quotes and turned into double quotes
                          ' on output; top-level elements are indented two spaces, grouped ones
                          ' four.
                          SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))
                        End With

                      Case "BlockReference" : With CType(curEnt, BlockReference)

                          'Iterate resulting list
                          Dim plines As List(Of Polyline) = SupExtBlockRef.ToPolylines(CType(curEnt, BlockReference))

                          ' Block geometry comes back as polylines wrapped in one group whose id
                          ' comes from DateTimeKey.
                          SvgWriter.WriteLine(StrDup(2, " ") & "<g id=""" & DateTimeKey() & """>")
                          For Each pline As Polyline In plines

                            'Draw polyline
                            Dim pnts As List(Of Point3d) = SupExtCurve.Points(pline)
                            ' The element is written as a polygon when the polyline is closed or
                            ' its first and last points coincide.
                            doctxt = CStr(IIf(pline.Closed Or (pnts(0) = pnts(pnts.Count - 1)),
                                              "<polygon", "<polyline"))

                            doctxt &= " points='"

                            For i As Integer = 0 To pnts.Count - 1
                              ' Puts a space before every coordinate pair but the first, giving "x
                              ' y x y ..." in the points attribute.
                              doctxt &= IIf(i > 0 And i < pnts.Count, " ", "")
                              doctxt &= RelativeX(ModInt, pnts(i)).ToString("F3")
                              doctxt &= " " & RelativeY(ModInt, pnts(i)).ToString("F3")
                            Next

                            doctxt &= "' stroke='" & htmlRGB & "' stroke-width='1' fill='none' />"
                            SvgWriter.WriteLine(StrDup(4, " ") & doctxt.Replace("'", Chr(34)))
                          Next
                          SvgWriter.WriteLine(StrDup(2, " ") & "</g>")

                        End With

                      Case "Circle" : With CType(curEnt, Circle)
                          doctxt = "<circle "
                          doctxt &= "cx='" & RelativeX(ModInt, .Center).ToString("F3") & "' "
                          doctxt &= "cy='" & RelativeY(ModInt, .Center).ToString("F3") & "' "
                          doctxt &= "r='" & .Radius.ToString("F3") & "' "

                          doctxt &= "stroke='" & htmlRGB & "' stroke-width='1' fill='none' />"
                          SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))
                        End With

                      Case "Ellipse" : With CType(curEnt, Ellipse)
                          doctxt = "<ellipse "
                          doctxt &= "cx='" & RelativeX(ModInt, .Center).ToString("F3") & "' "
                          doctxt &= "cy='" & RelativeY(ModInt, .Center).ToString("F3") & "' "
                          doctxt &= "rx='" & .MajorRadius.ToString("F3") & "' "
                          doctxt &= "ry='" & .MinorRadius.ToString("F3") & "' "
                          ' The rotation is minus the major-axis angle in degrees, about the
                          ' center; e.g. a major axis along (0,1) gives rotate(-90.000 cx cy).
                          doctxt &= "transform='rotate(" & (-Atan2(.MajorAxis.Y, .MajorAxis.X) * 180.0# / PI).ToString("F3") & " " & RelativeX(ModInt, .Center).ToString("F3") & " " & RelativeY(ModInt, .Center).ToString("F3") & ")' "

                          doctxt &= "stroke='" & htmlRGB & "' stroke-width='1' fill='none' />"
                          SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))
                        End With

                      Case "Line" : With CType(curEnt, Line)
                          doctxt = "<line "
                          doctxt &= "x1='" & RelativeX(ModInt, .StartPoint).ToString("F3") & "' "
                          doctxt &= "y1='" & RelativeY(ModInt, .StartPoint).ToString("F3") & "' "
                          doctxt &= "x2='" & RelativeX(ModInt, .EndPoint).ToString("F3") & "' "
                          doctxt &= "y2='" & RelativeY(ModInt, .EndPoint).ToString("F3") & "' "

                          ' Lines carry no fill attribute.
                          doctxt &= "stroke='" & htmlRGB & "' stroke-width='1' />"
                          SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))
                        End With

                      Case "DBText", "MText"

                        Dim plines As List(Of Polyline)

                        If TypeOf curEnt Is MText Then
                          plines = SupExtText.ToPolylines(CType(curEnt, MText))
                        Else
                          ' Single-line text is first converted to MText, so both kinds share one
                          ' conversion to outline polylines.
                          plines = SupExtText.ToPolylines(SupExtText.ToMtext(CType(curEnt, DBText)))
                        End If

                        SvgWriter.WriteLine(StrDup(2, " ") & "<g id=""" & DateTimeKey() & """>")
                        For Each pline As Polyline In plines

                          'Draw polyline
                          Dim pnts As List(Of Point3d) = SupExtCurve.Points(pline)
                          doctxt = CStr(IIf(pline.Closed Or (pnts(0) = pnts(pnts.Count - 1)),
                                            "<polygon", "<polyline"))

                          doctxt &= " points='"

                          For i As Integer = 0 To pnts.Count - 1
                            doctxt &= IIf(i > 0 And i < pnts.Count, " ", "")
                            doctxt &= RelativeX(ModInt, pnts(i)).ToString("F3")
                            doctxt &= " " & RelativeY(ModInt, pnts(i)).ToString("F3")

                          Next

                          doctxt &= "' stroke='" & htmlRGB & "' stroke-width='1' fill='none' />"
                          SvgWriter.WriteLine(StrDup(4, " ") & doctxt.Replace("'", Chr(34)))

                        Next

                        SvgWriter.WriteLine(StrDup(2, " ") & "</g>")

                      Case "DBPoint" : With CType(curEnt, DBPoint)

                          '<circle cx="125" cy="125" r="75"
                          '        fill="orange" stroke="#FF0000" stroke-width="2" />

                          doctxt = "<circle "
                          doctxt &= "cx='" & RelativeX(ModInt, .Position).ToString("F3") & "' "
                          doctxt &= "cy='" & RelativeY(ModInt, .Position).ToString("F3") & "' "
                          doctxt &= "r='" & PSDispSize.ToString("F3") & "' "
                          doctxt &= "stroke='" & htmlRGB & "' stroke-width='1' fill='none' />"
                          SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))

                        End With

                      Case "Polyline" : With CType(curEnt, Polyline)
                          ' Bulged polylines become a path of L and A segments; those without
                          ' bulges become a plain point list.
                          Dim vertices As List(Of Vertex3d) = GetData(curEnt)

                          If Vertex3dList.HasBulges(vertices) Then
                            ' Repeating the first vertex makes the loop below draw the closing
                            ' segment, including its arc when the last vertex has a bulge.
                            If .Closed Then vertices.Add(vertices(0))

                            ' A bulge belongs to the segment that starts at its vertex, so each
                            ' step uses the previous vertex's bulge.
                            Dim oldbulge As Double = 0
                            doctxt = "<path d='"

                            ' The stroke width is a tenth of the scaled constant width, never
                            ' below 1; e.g. width 20 at factor 1 gives 2.0.
                            Dim strkwdth As Double = Math.Max(CType(curEnt, Polyline).ConstantWidth() * pdr.Value * 0.1, 1.0#)

                            doctxt &= "M " & RelativeX(ModInt, vertices(0).Point).ToString("F3") & " "
                            doctxt &= RelativeY(ModInt, vertices(0).Point).ToString("F3") & " "

                            For i As Integer = 1 To vertices.Count - 1
                              If oldbulge = 0 Then
                                doctxt &= "L "
                                doctxt &= RelativeX(ModInt, vertices(i).Point).ToString("F3") & " "
                                doctxt &= RelativeY(ModInt, vertices(i).Point).ToString("F3")
                              Else
                                ' Bulge b is the tangent of a quarter of the included angle, so
                                ' half that angle is 2·atan|b| and the radius is (chord/2) divided
                                ' by its sine; a semicircle with b = 1 and chord 10 gives 5 /
                                ' sin(90°) = 5.
                                Dim radio As Double = Math.Abs(DistanceTo(vertices(i - 1).Point, vertices(i).Point) / 2 / Sin(Atan(Math.Abs(oldbulge)) * 2))
                                doctxt &= "A " & CStr(radio.ToString("F3")) & " " & CStr(radio.ToString("F3")) & " "
                                ' The large-arc flag stays 0; the sweep flag is 0 for a positive
                                ' bulge and 1 for a negative one.
                                doctxt &= "0 0 " & CStr(IIf(oldbulge > 0, "0 ", "1 "))
                                doctxt &= RelativeX(ModInt, vertices(i).Point).ToString("F3") & " "
                                doctxt &= RelativeY(ModInt, vertices(i).Point).ToString("F3")
                              End If
                              doctxt &= CStr(IIf(i < (vertices.Count - 1), " ", ""))

                              oldbulge = vertices(i).Bulge
                            Next

                            ' Z closes the path after the explicit return segment already drawn.
                            doctxt &= CStr(IIf(CType(curEnt, Polyline).Closed, " Z", ""))
                            doctxt &= "' stroke='" & htmlRGB
                            doctxt &= "' stroke-width='" & strkwdth.ToString("F1")
                            doctxt &= "' fill='none' />"

                            SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))

                          Else
                            Dim pnts As List(Of Point3d) = SupExtEntity.Points(curEnt)
                            doctxt = CStr(IIf(IsClosed(curEnt), "<polygon", "<polyline"))

                            doctxt &= " points='"

                            For i As Integer = 0 To pnts.Count - 1
                              doctxt &= IIf(i > 0 And i < pnts.Count, " ", "")
                              doctxt &= RelativeX(ModInt, pnts(i)).ToString("F3")
                              doctxt &= " " & RelativeY(ModInt, pnts(i)).ToString("F3")

                            Next

                            doctxt &= "' stroke='" & htmlRGB & "' stroke-width='1' fill='none' />"
                            SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))

                          End If

                        End With

                      ' Solids are filled with their own color as well as stroked.
                      Case "Solid" : With CType(curEnt, Solid)
                          Dim pnts As List(Of Point3d) = SupExtEntity.Points(curEnt)

                          doctxt = "<polygon points='"

                          For i As Integer = 0 To pnts.Count - 1
                            doctxt &= IIf(i > 0 And i < pnts.Count, " ", "")
                            doctxt &= RelativeX(ModInt, pnts(i)).ToString("F3")
                            doctxt &= " " & RelativeY(ModInt, pnts(i)).ToString("F3")
                          Next

                          doctxt = doctxt & "' stroke='" & htmlRGB
                          doctxt = doctxt & "' stroke-width='1' fill='" & htmlRGB & "' />"
                          SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))
                        End With

                      Case "Spline" : With CType(curEnt, Spline)
                          ' The spline is sampled into points by SupExtEntity.Points, which also
                          ' receives the scale factor.
                          Dim pnts As List(Of Point3d) = SupExtEntity.Points(CType(curEnt, Spline), pdr.Value)

                          doctxt = IIf(IsClosed(curEnt), "<polygon", "<polyline")
                          doctxt &= " points='"

                          For i As Integer = 0 To pnts.Count - 1
                            doctxt &= IIf(i > 0 And i < pnts.Count, " ", "")
                            doctxt &= RelativeX(ModInt, pnts(i)).ToString("F3")
                            doctxt &= " " & RelativeY(ModInt, pnts(i)).ToString("F3")
                          Next

                          doctxt &= "' stroke='" & htmlRGB & "' stroke-width='1' fill='none' />"
                          SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))

                        End With

                      ' Old-style 2D/3D polylines, multilines and every other class not matched
                      ' above are written as a point list.
                      Case Else
                        Dim pnts As List(Of Point3d) = SupExtEntity.Points(curEnt)
                        doctxt = CStr(IIf(IsClosed(curEnt), "<polygon", "<polyline"))
                        doctxt &= " points='"

                        For i As Integer = 0 To pnts.Count - 1

                          doctxt &= IIf(i > 0 And i < pnts.Count, " ", "")
                          doctxt &= RelativeX(ModInt, pnts(i)).ToString("F3")
                          doctxt &= " " & RelativeY(ModInt, pnts(i)).ToString("F3")
                        Next

                        doctxt &= "' stroke='" & htmlRGB & "' stroke-width='1' fill='none' />"
                        SvgWriter.WriteLine(StrDup(2, " ") & doctxt.Replace("'", Chr(34)))

                    End Select

                    ProgressBump(ActEdt)

                  Next

                  ProgressStop(ActEdt)

                  ' Aborting rolls back the scaling and every ForWrite open, so the export leaves
                  ' the drawing unchanged.
                  Tx.Abort()

                End Using

                ' The root element is closed after all entities have been written.
                SvgWriter.WriteLine("</svg>")
                SvgWriter.Close()
              End Using

            End If

          End With

        End Using

      End If

    End If

  End Sub

End Module
