' Asks the user to pick objects and, in one transaction, clears the extended data of each picked
' entity. It does this by gathering the registered application names first and then replacing each
' application's data in a second pass.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Colors

Partial Public Module ObjCmdUtils

    Public Sub XDataStrip()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS Select Objects to Remove Xdata ...", True)

        Dim UserPrompt As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()

        ' A cancelled or empty pick does nothing.
        If UserPrompt.Status = PromptStatus.OK Then
            Using UserTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each objid As ObjectId In UserPrompt.Value.GetObjectIds
                    Dim ent As Entity = CType(UserTrans.GetObject(objid, OpenMode.ForWrite, False), Entity)

                    If ent.XData IsNot Nothing Then
                        Dim modifiedXdata As New List(Of String)
                        For Each xdatalin As TypedValue In ent.XData
                            ' Code 1001 starts each application's xdata section, so an entity with
                            ' data from two applications gives two names.
                            If xdatalin.TypeCode = 1001 Then
                                modifiedXdata.Add(xdatalin.Value.ToString())
                            End If
                        Next

                        ' Setting a buffer that holds only an application name clears that
                        ' application's xdata.
                        For Each strXdata As String In modifiedXdata
                            ent.XData = New ResultBuffer(New TypedValue(1001, strXdata))
                        Next

                    End If
                Next
                ' Without a commit, the changes are discarded when the transaction is disposed.
                UserTrans.Commit()
            End Using
        End If
    End Sub
End Module 'ObjCmdUtils
