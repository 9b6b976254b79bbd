' Draws contour lines across a selected SubD mesh at a user-given interval and then joins them
' into polylines. Each triangle of the mesh yields its own segments, and each segment is drawn as
' a separate line whose id is collected. After the transaction commits, these lines become the
' current selection, so a scripted PEDIT can join them through the previous selection set. The
' system variables changed for that command are restored afterwards.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application


Partial Module MesCmdUtils

    <CommandMethod("DataSurface", "SurDrwCon", CommandFlags.UsePickSet + CommandFlags.Redraw + CommandFlags.Modal)> _
    Public Sub Contour()

        '-- Initialize Command
        SupExtEditor.SetCommandHelp(ActEdt, "")

        '-- Get Registry Value
        Dim RegKey As String = "SurDrwCon"

        '-- Select Mesh
        Dim PrPnt As New PromptEntityOptions(vbLf + "DS> Select Mesh Object:")
        PrPnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        PrPnt.AddAllowedClass(GetType(SubDMesh), True)
        Dim PrRes1 As PromptEntityResult = ActEdt.GetEntity(PrPnt)
        If PrRes1.Status <> PromptStatus.OK Then Exit Sub

        '-- Get Contour Interval
        Dim PrNum As New PromptDoubleOptions(vbCrLf + "DS> Contour Interval:")
        PrNum.AllowZero = False : PrNum.AllowNegative = False
        PrNum.AllowNone = True
        PrNum.UseDefaultValue = True
        ' Zero and negative intervals are refused, and pressing Enter accepts the default, which
        ' comes from the registry and is 1.0 on first use.
        PrNum.DefaultValue = RegGetValue("ToolPac", RegKey, "ConInt", 1.0)
        Dim PrKey As PromptDoubleResult = ActEdt.GetDouble(PrNum)
        If PrKey.Status <> PromptStatus.OK Then Exit Sub

        '-- Array of output entities.
        Dim Output As New List(Of ObjectId)

        RegPutValue("ToolPac", RegKey, "ConInt", PrKey.Value)

        '-- Start DataBase Transaction
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

            '-- Get Current Space Object
            Dim ActSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            '-- Get the main mesh object.
            Dim SelObj As ObjectId = PrRes1.ObjectId
            Dim SelMsh As SubDMesh = SelObj.GetObject(OpenMode.ForRead)
            Dim ColTria As List(Of Triangle) = Triangles(SelMsh)

            '-- Contour triangles
            For Each obj In ColTria
                Dim ColSegm As List(Of Segment) = obj.Contours(PrKey.Value)
                '-- Create Lines
                For Each sg In ColSegm
                    Dim PLine As Line = ActSpc.AddLine(sg.BegPnt, sg.EndPnt)
                    Output.Add(PLine.ObjectId)
                Next
            Next

            ActTrn.Commit()

        End Using

        '-- Highlight Output and Change Display Order
        SetSelection(ActEdt, Output)

        ' Both variables are saved first so the Finally block can restore the user's values even
        ' if the command throws.
        Dim DwOCtl As Int16 = AcadApp.GetSystemVariable("DRAWORDERCTL")
        Dim CmdEch As Int16 = AcadApp.GetSystemVariable("CMDECHO")
        Try
        AcadApp.SetSystemVariable("CMDECHO", 0)
        AcadApp.SetSystemVariable("DRAWORDERCTL", 0)
        Using AcRes As New ResultBuffer
            ' 5005 is the string result type for command arguments; the tokens run PEDIT with
            ' Multiple on the Previous selection, end the selection, answer Yes to turning lines
            ' into polylines, choose Join, accept the default fuzz distance and then leave the
            ' command.
            AcRes.Add(New TypedValue(5005, "_PEDIT"))
            AcRes.Add(New TypedValue(5005, "_M"))
            AcRes.Add(New TypedValue(5005, "_P"))
            AcRes.Add(New TypedValue(5005, ""))
            AcRes.Add(New TypedValue(5005, "_Y"))
            AcRes.Add(New TypedValue(5005, "_J"))
            AcRes.Add(New TypedValue(5005, ""))
            AcRes.Add(New TypedValue(5005, ""))
            RunCommand(AcRes)
        End Using
        Finally
        AcadApp.SetSystemVariable("DRAWORDERCTL", DwOCtl)
        AcadApp.SetSystemVariable("CMDECHO", CmdEch)
        End Try

    End Sub

End Module
