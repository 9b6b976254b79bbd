' Numbers picked annotation objects in the order they are picked. Load fills the prefix, suffix,
' start, increment, repeat and decimal fields from stored settings, and closing saves them back.
' Accept hides the form and loops over nested-entity prompts. Each pick gets prefix, current value
' and suffix written into it. After the repeat count of picks, the value advances by the
' increment. Any prompt that does not return OK ends the loop.
Imports BdsDb = Teigha.DatabaseServices
Imports BgeMth = Teigha.Geometry.Matrix3d
Imports BgePt3d = Teigha.Geometry.Point3d
Imports BgiWdm = Bricscad.Windows

Public Class AnnIncrFill

    'Command Parameters

    'Object Key
    Private ObjKey As String = "AnnIncFil"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' Hides the form so the user can pick objects in the drawing.
        FormHide(ActEdt(), Me, False)
        EchoString(ActEdt(), "DS> Pick multiple annotation objects in order desired ...", True)

        'Command Parameters

        'Annotation Text
        Dim ActTex As String
        Dim ActText As String
        ' The "F" prefix makes DecTxt a fixed-point decimal count: with 2 decimals, a start of "1"
        ' shows as "1.00".
        Dim DecFmt As String
        'Object Selected
        Dim Obj As BdsDb.Entity
        'Object Result
        Dim Res As Bricscad.EditorInput.PromptEntityResult
        'Object Options
        Dim Ops As Bricscad.EditorInput.PromptNestedEntityOptions

        Dim UseForce As Boolean
        Dim Reps As Integer

        Reps = 0
        UseForce = False

        'Inputs and Values
        ActTex = BegTxt.Text : DecFmt = "F" & DecTxt.Text
        While UseForce = False
            ActText = ""
            ' Text that is not numeric is written unformatted and never advances, so every pick
            ' receives the same text.
            If IsNumeric(ActTex) Then
                ActText = PreTxt.Text & CDbl(ActTex).ToString(DecFmt) & SufTxt.Text
            Else
                ActText = PreTxt.Text & ActTex & SufTxt.Text
            End If
            Ops = New Bricscad.EditorInput.PromptNestedEntityOptions(vbCrLf & "DS> Select annotation for (" & ActText & "):")
            Dim RbAry = New List(Of BdsDb.TypedValue) From {
                New BdsDb.TypedValue(CInt(BdsDb.DxfCode.Start), "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE")}
            Res = ActEdt().GetNestedEntity(Ops)
            If Res.Status = Bricscad.EditorInput.PromptStatus.OK Then
                Using Act = ActDbs().TransactionManager.StartTransaction()
                    ' Opens one transaction per pick and commits it, so earlier picks keep their
                    ' text when the loop later stops.
                    Obj = Res.ObjectId.GetObject(BdsDb.OpenMode.ForWrite)
                    Obj.SetText(ActText)
                    Act.Commit()
                End Using
                Reps = Reps + 1
                ' Example: with RepTxt 2 and IncTxt 1, two picks get "1" and the third gets "2".
                ' Reps is at least 1 when this is tested, so a repeat count below 1 never matches
                ' and the value never advances.
                If Reps = SupExtStrings.ToInteger(RepTxt.Text) Then
                    If IsNumeric(ActTex) Then
                        ' The value is stored back as a string so the next pass repeats the
                        ' IsNumeric test and applies the format.
                        ActTex = CStr(CDbl(ActTex) + SupExtStrings.ToSingle(IncTxt.Text))
                    End If
                    Reps = 0
                End If
            Else
                ' Cancel, Escape or any other non-OK result stops the numbering.
                UseForce = True
            End If
        End While
        Enabled = True ' FormHide disabled the form, and Mono ignores Close on a disabled form: FormClosing, which saves the settings, would not run.
        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click

        ShowHelp(ActEdt(), ObjKey)

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue("ToolPac", ObjKey, "PreTxt", PreTxt.Text)
        RegPutValue("ToolPac", ObjKey, "SufTxt", SufTxt.Text)
        RegPutValue("ToolPac", ObjKey, "BegTxt", BegTxt.Text)
        RegPutValue("ToolPac", ObjKey, "IncTxt", IncTxt.Text)
        RegPutValue("ToolPac", ObjKey, "RepTxt", RepTxt.Text)
        RegPutValue("ToolPac", ObjKey, "DecTxt", DecTxt.Text)

    End Sub

    ''' <summary>
    ''' The defaults give an unprefixed sequence 1, 2, 3 with no decimals.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Command Parameters

        PreTxt.Text = CStr(RegGetValue("ToolPac", ObjKey, "PreTxt", ""))
        SufTxt.Text = CStr(RegGetValue("ToolPac", ObjKey, "SufTxt", ""))
        BegTxt.Text = CStr(RegGetValue("ToolPac", ObjKey, "BegTxt", "1"))
        IncTxt.Text = CStr(RegGetValue("ToolPac", ObjKey, "IncTxt", "1"))
        RepTxt.Text = CStr(RegGetValue("ToolPac", ObjKey, "RepTxt", "1"))
        DecTxt.Text = CStr(RegGetValue("ToolPac", ObjKey, "DecTxt", "0"))

    End Sub

End Class
