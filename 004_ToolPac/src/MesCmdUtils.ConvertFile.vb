' Converts a mesh file from one format to another without touching the drawing. The user picks a
' source through the import filters and a target through the export filters. The source is loaded
' into a MeshFile, and only if it reports itself valid is it written out, with an option chosen
' from the target file name. Cancelling either dialog ends the command before any work starts, and
' the elapsed time is echoed to the command line around the conversion.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Partial Module MesCmdUtils

    '============================================================================

    <CommandMethod("DataSurface", "SurTolConvFile", CommandFlags.Session)> _
    Public Sub ConvertFile()

        '-- Select Mesh File
        Using OpenFileDlg As New OpenFileDialog
            OpenFileDlg.Filter = ExtFilters(MeshSupport.MesImportFilters)
            OpenFileDlg.Title = "Load Cloud File"
            ' The save dialog is nested inside this Using, so both dialogs are disposed on every
            ' exit path, including the early Exit Sub.
            If OpenFileDlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            '-- Select Output File
            Using SaveFileDlg As New SaveFileDialog
                SaveFileDlg.Filter = ExtFilters(MeshSupport.MesExportFilters)
                SaveFileDlg.Title = "Save Mesh Object File"
                If SaveFileDlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                '-- Convert File
                Dim StartTime As Date = Now

                Dim TmpName As String = System.IO.Path.GetTempFileName

                '-- Initialize Progress Meter
                EchoString(ActEdt, "DS> Converting Mesh Object File ... ", False)
                ' DoEvents lets the echoed text appear before the conversion blocks the thread.
                DoEvents()

                '-- Define Processing Object
                Dim FlMesh As New MeshFile

                '-- Import Mesh
                FlMesh.Import(OpenFileDlg.FileName)
                If FlMesh.IsValid = True Then

                    '-- Define Type of File to be Exported
                    Dim Options As Integer = 0
                    ' The export option is derived from the output file name alone, not from the
                    ' input file.
                    Options = MeshSupport.MesOutputOption(SaveFileDlg.FileName)

                    '-- Export Mesh to File
                    FlMesh.Export(SaveFileDlg.FileName, Options)

                End If
                FlMesh = Nothing

                '-- Delete Temporary File
                If System.IO.File.Exists(TmpName) Then System.IO.File.Delete(TmpName)

                '-- Terminate Progress Meter
                EchoString(ActEdt, "DS> Converting Mesh Object File ... " + Now.Subtract(StartTime).TotalSeconds.ToString("0.0000 Seconds"), True)
                DoEvents()

            End Using

        End Using

    End Sub

End Module
