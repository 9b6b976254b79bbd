' Numbers annotation entities in sequence. The user sets a prefix, suffix, start value, increment,
' repeat count and decimal places, then picks entities one at a time, and each pick receives the
' current label. Settings are read from the registry when the form loads and written back when it
' closes, so the last-used values come back next time. Picking continues until a prompt returns
' anything other than OK, and then the form closes.
Imports System.Math
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.BoundaryRepresentation
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.BoundaryRepresentation
Imports IntelliCAD.Geometry


Public Class AnnIncrFill
    Private ObjKey As String = "AnnIncFil"

    ' subroutine to handle the accept button
    Private Sub Accept_Click(sender As Object, e As EventArgs) _
    Handles Accept.Click
        FormHide(ActEdt(), Me, False)
        EchoString(ActEdt(), "DS> Pick multiple annotation objects in order desired ...", True)
        Dim ICtr As Integer = 0
        Dim TStp As Boolean = False
        Dim Text As String
        Dim CVal = BegTxt.Text
        ' Builds a fixed-point .NET format string: a DecTxt of "2" gives "F2", so a value of 3
        ' shows as "3.00".
        Dim DOut = "F" + DecTxt.Text
        Do Until TStp = True
            Text = ""
            ' Only a numeric value is formatted and later incremented; any other start text is
            ' used as typed for every pick.
            If IsNumeric(CVal) Then
                Text = PreTxt.Text + CDbl(CVal).ToString(DOut) + SufTxt.Text
            Else
                Text = PreTxt.Text + CVal + SufTxt.Text
            End If
            Dim nstPer As PromptNestedEntityOptions = New PromptNestedEntityOptions("" & vbCr & vbLf + "DS> Select annotation for (" + Text + "):")
            Dim tvl As List(Of Teigha.DatabaseServices.TypedValue) = New List(Of Teigha.DatabaseServices.TypedValue)
            tvl.Add(New Teigha.DatabaseServices.TypedValue(0, "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"))
            ' A cancelled or empty pick returns a status other than OK, which ends the loop
            ' through TStp.
            Dim per = ActEdt.GetNestedEntity(nstPer)
            If per.Status = PromptStatus.OK Then
                Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs().TransactionManager.StartTransaction()
                    ' Each label is written in its own transaction, so earlier picks stay
                    ' committed if a later one is cancelled.
                    Dim ent As Teigha.DatabaseServices.Entity = per.ObjectId.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
                    SetText(ent, Text)
                    ActTrn.Commit()
                End Using
                ICtr = ICtr + 1
                ' The value advances only after RepTxt picks: with start 1, increment 1 and repeat
                ' 2, the labels run 1, 1, 2, 2, 3.
                If ICtr = ToInteger(RepTxt.Text) Then
                    If IsNumeric(CVal) Then CVal = CVal + ToSingle(IncTxt.Text)
                    ICtr = 0
                End If
            Else
                TStp = True
            End If
        Loop
        Me.Close()
    End Sub
    ' Subroutine to handle the cancel button
    Private Sub Cancel_Click(sender As Object, e As EventArgs) _
    Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) _
    Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ' subroutine to handle closing of the dialog box
    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles MyBase.FormClosing
        ' Saved on every close, including Cancel, so whatever is in the fields becomes the next
        ' default.
        RegPutValue("ToolPac", ObjKey, "PreTxt", PreTxt.Text)
        RegPutValue("ToolPac", ObjKey, "SufTxt", SufTxt.Text)
        RegPutValue("ToolPac", ObjKey, "BegTxt", BegTxt.Text)
        RegPutValue("ToolPac", ObjKey, "IncTxt", IncTxt.Text)
        RegPutValue("ToolPac", ObjKey, "RepTxt", RepTxt.Text)
        RegPutValue("ToolPac", ObjKey, "DecTxt", DecTxt.Text)
    End Sub

    ' subroutine to handle loading of the form/dialog box
    Private Sub MainForm_Load(ByVal sender As Object,
                              ByVal e As System.EventArgs) _
    Handles MyBase.Load
        ' The defaults given here apply only when nothing has been stored yet.
        PreTxt.Text = RegGetValue("ToolPac", ObjKey, "PreTxt", "")
        SufTxt.Text = RegGetValue("ToolPac", ObjKey, "SufTxt", "")
        BegTxt.Text = RegGetValue("ToolPac", ObjKey, "BegTxt", "1")
        IncTxt.Text = RegGetValue("ToolPac", ObjKey, "IncTxt", "1")
        RepTxt.Text = RegGetValue("ToolPac", ObjKey, "RepTxt", "1")
        DecTxt.Text = RegGetValue("ToolPac", ObjKey, "DecTxt", "0")
    End Sub
End Class
