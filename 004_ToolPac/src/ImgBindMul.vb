' Converts raster images attached to the active drawing into blocks of coloured squares, one
' square or merged rectangle per non-white pixel. MainForm_Load lists the image definitions whose
' source file has a supported image extension, and restores the saved tolerance and method.
' Accept_Click then does all work in one transaction. For each selected definition it rebuilds a
' same-named block from the bitmap and replaces every raster image of that definition in each
' layout with a reference to the block. It then erases the definition. The first two methods
' insert references to a shared anonymous unit-square block, which is found or created once per
' run.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports IoFile = System.IO.File
Imports IoPath = System.IO.Path

Imports SysCol = System.Collections
Imports SysDrw = System.Drawing
Imports SysFod = System.Windows.Forms

Public Partial Class ImgBindMul

	'==================================================================================================
	'=  Members
	'==================================================================================================

	Private ObjKey As String = "ImgBndMul"

	''' <summary>
	''' Stored in the Comments of the anonymous unit-square block, so later runs find and reuse it
	''' instead of adding another.
	''' </summary>
	Private Const SolSig As String = "ToolPac ImageBind Pixel"

	'==================================================================================================
	'=  Constructor
	'==================================================================================================

	Public Sub New()

		Me.InitializeComponent()

	End Sub

	Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

		' Returns before any transaction is opened, so the drawing is left untouched.
		If (Me.DefLst.SelectedItems.Count = 0) Then
			MsgBox("Nothing To Do", MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If

		Dim CurDb As Database = DocumentManager.MdiActiveDocument.Database

		Using Trans As Transaction = CurDb.TransactionManager.StartTransaction()
			'
			'	Get BlockTable
			'
			Dim BlockTbl As BlockTable = CurDb.BlockTableId.GetObject(OpenMode.ForWrite)

			'
			'	Check if a solid block is present
			'
			Dim ImageDictId As ObjectId = RasterImageDef.GetImageDictionary(CurDb)
			Dim ImageDict As DBDictionary = Trans.GetObject(ImageDictId, OpenMode.ForRead)
			' Passed to IsSimilar when deciding whether a pixel counts as white background; the
			' list offers 0 to 128.
			Dim Tolerance As Byte = CByte(Me.ColTol.Text)

			Dim BlqSolId As ObjectId = ObjectId.Null

			' Only an anonymous block carrying SolSig qualifies, so a user block with the same
			' comment but a real name is ignored.
			For Each Id As ObjectId In BlockTbl
				Dim Blq1 As BlockTableRecord = Trans.GetObject(Id, OpenMode.ForRead)

				If Blq1.IsAnonymous AndAlso (Blq1.Comments = SolSig) Then
					BlqSolId = Blq1.ObjectId
					Exit For
				End If
			Next
			'
			'	Define the solid if not found
			'
			If (BlqSolId = ObjectId.Null) Then
				Using Blq2 As New BlockTableRecord()
					Blq2.Name = "*U"
					Blq2.Comments = SolSig
					BlockTbl.Add(Blq2)
					Trans.AddNewlyCreatedDBObject(Blq2, True)

					BlqSolId = Blq2.ObjectId
					' Corner order (0,0),(1,0),(0,-1),(1,-1) gives a filled square, because a
					' Solid's third and fourth points form the opposite edge. The square hangs
					' below its insertion point, matching image rows that grow downward as Y goes
					' negative.
					Dim Solid As New Solid(New Point3d(0, 0, 0), New Point3d(1, 0, 0), New Point3d(0, -1, 0), New Point3d(1, -1, 0))

					'	 Write Solid Definition
					Solid.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 0)
					' ACI 0 is ByBlock, so each reference's own RGB colour shows through.
					Blq2.AppendEntity(Solid)

					Trans.AddNewlyCreatedDBObject(Solid, True)
				End Using
			End If
			'
			'	Process Selected Items
			'
			SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing:", Me.DefLst.SelectedItems.Count)

			For Each SelName As String In Me.DefLst.SelectedItems
				Dim Blq3 As BlockTableRecord = Nothing

				' An existing block of the same name is emptied and refilled, so rerunning
				' rebuilds it rather than duplicating its contents.
				If BlockTbl.Has(SelName) Then
					'
					'	Cleanup Block
					'
					Blq3 = Trans.GetObject(BlockTbl(SelName), OpenMode.ForWrite)

					For Each Id As ObjectId In Blq3
						Dim Ent As Entity = Trans.GetObject(Id, OpenMode.ForWrite, True)
						Ent.Erase()
					Next

				Else
					'	Create Block Record
					Blq3 = New BlockTableRecord()
					Blq3.Name = SelName
					BlockTbl.Add(Blq3)
					Trans.AddNewlyCreatedDBObject(Blq3, True)
				End If
				'
				'	Get Image FileName for Items
				'
				Dim SrcFileName As String = ""
				Dim SrcImgDefId As ObjectId = ObjectId.Null
				Dim ImageDef As RasterImageDef = Nothing

				' Dictionary keys are the names shown in DefLst, so the selected name identifies
				' its definition directly.
				For Each Object0 As SysCol.DictionaryEntry In ImageDict
					If (Object0.Key.ToString = SelName) Then
						ImageDef = Trans.GetObject(Object0.Value, OpenMode.ForWrite)
						SrcFileName = ImageDef.ActiveFileName
						SrcImgDefId = ImageDef.ObjectId
						Exit For
					End If
				Next

				SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Processing [" + SelName + "] ...", False)

				Using Bitmap As New SysDrw.Bitmap(SrcFileName)
				' Pixels occupy Y from 0 down to -Height, so this base point is the grid's
				' lower-left corner. That lets a reference placed at a raster image's lower-left
				' origin line up with the image.
				Blq3.Origin = New Point3d(0, -Bitmap.Height, 0)
				'
				'	Replace transparent in image with white
				'
				For Row As Integer = 0 To Bitmap.Height - 1
					For Col As Integer = 0 To Bitmap.Width - 1

						' Fully transparent pixels become white so the white test skips them.
						If Bitmap.GetPixel(Col, Row).A = 0 Then
							Bitmap.SetPixel(Col, Row, SysDrw.Color.White)
						End If
					Next
				Next

				For Row As Integer = 0 To Bitmap.Height - 1
					For Col As Integer = 0 To Bitmap.Width - 1
						'
						'	Get Pixels
						'
						Dim ColPix As SysDrw.Color = Bitmap.GetPixel(Col, Row)

						' This also skips pixels already whitened by the merging below, so each
						' coloured pixel is drawn by exactly one shape.
						If (SupExtColorSys.IsSimilar(ColPix, SysDrw.Color.White, Tolerance)) Then
							Continue For
						End If

						Dim stepsY As Integer = 1
						Dim stepsX As Integer = 1

						' Index 0 merges runs into rectangles, index 1 draws one reference per
						' pixel, and any higher index draws plain Solids.
						If (Me.OptMth.SelectedIndex = 0) Then
							'
							'	Horizontal Optimization
							'
							If (Col < Bitmap.Width - 1) Then
								' Consumes the exact-colour run to the right, whitening each
								' pixel. Example: cols 3 to 6 red and col 7 blue gives stepsX = 4.
								If Bitmap.GetPixel(Col + 1, Row) = ColPix Then
									For CurCol As Integer = Col + 1 To Bitmap.Width - 1
										If (Bitmap.GetPixel(CurCol, Row) <> ColPix) Then
											Exit For
										End If
										Bitmap.SetPixel(CurCol, Row, SysDrw.Color.White)
										stepsX += 1
									Next
								End If
							End If
							'
							'	Vertical Optimization
							'
							If stepsX > 1 Then
								If (Row < Bitmap.Height - 1) Then
									' Each following row must match the full run width exactly, or
									' growth stops. Example: rows 0 to 2 red across cols 3 to 6,
									' and row 3 red only in cols 3 to 5, gives a 4×3 rectangle.
									For CurRow As Integer = Row + 1 To Bitmap.Height - 1
										Dim stepsXT As Integer = 0
										For CurCol As Integer = Col To Col + stepsX - 1
											If (Bitmap.GetPixel(CurCol, CurRow) <> ColPix) Then
												Exit For
											End If
											stepsXT += 1
										Next

										' A partial match is left unwhitened, so those pixels are
										' picked up later as their own shapes.
										If (stepsXT <> stepsX) Then
											Exit For
										End If
										For CurCol As Integer = Col To Col + stepsX - 1
											Bitmap.SetPixel(CurCol, CurRow, SysDrw.Color.White)
										Next
										stepsY += 1
									Next
								End If
							End If
						End If
						'
						'	Insert Block for Horizontal and layered approach
						'
						If (Me.OptMth.SelectedIndex < 2) Then
							Dim BlqOrigin As New Point3d(Col, -Row, 0)
							Using BlqRef As New BlockReference(BlqOrigin, BlqSolId)

								BlqRef.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(ColPix.R, ColPix.G, ColPix.B)
								' Stretches the unit square over the stepsX × stepsY rectangle
								' starting at this pixel; with index 1 both stay 1.
								BlqRef.ScaleFactors = New Scale3d(stepsX, stepsY, 1)
								Blq3.AppendEntity(BlqRef)

								Trans.AddNewlyCreatedDBObject(BlqRef, True)
							End Using

						Else
							' No merging happens on this path, so each pixel gets its own Solid.
							Dim Solid As New Solid(New Point3d(Col + 0, -Row + 0, 0), New Point3d(Col + 1, -Row + 0, 0),
														 New Point3d(Col + 0, -Row - 1, 0), New Point3d(Col + 1, -Row - 1, 0))

							Solid.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(ColPix.R, ColPix.G, ColPix.B)
							Blq3.AppendEntity(Solid)

							Trans.AddNewlyCreatedDBObject(Solid, True)
						End If
					Next
				Next
				'
				'	Cleanup
				'
				For Each Id As ObjectId In BlockTbl
					Dim Blq4 As BlockTableRecord = Trans.GetObject(Id, OpenMode.ForWrite)

					' Model space and every paper-space layout are searched, so every placement of
					' this image is replaced.
					If (Blq4.IsLayout = True) Then
						'	Erase Image
						For Each Id2 As ObjectId In Blq4
							' The last argument opens entities even on locked layers, so those
							' images can be erased too.
							Dim Ent As Entity = Trans.GetObject(Id2, OpenMode.ForWrite, False, True)
							If (Ent.GetType().Name = "RasterImage") Then
								Dim Ent2 As RasterImage = Ent

								If (SrcImgDefId = Ent2.ImageDefId) Then
									'	Insert Items 
									Dim ImgOrigin As Point3d = Ent2.Orientation.Origin
									Dim ImgWidth As Double = Ent2.Orientation.Xaxis.Length
									Dim ImgHeight As Double = Ent2.Orientation.Yaxis.Length
									' ScaleX maps pixels to drawing units. Example: a
									' 200-pixel-wide bitmap placed 50 units wide gives 0.25 per
									' pixel.
									Dim ImgAngle As Double = Vector3d.XAxis.GetAngleTo(Ent2.Orientation.Xaxis, Vector3d.ZAxis)
									Dim ScaleX As Double = ImgWidth / Bitmap.Width
									Dim ScaleY As Double = ImgHeight / Bitmap.Height

									Using BlqRef As New BlockReference(ImgOrigin, BlockTbl(SelName))
										BlqRef.SetDatabaseDefaults(CurDb)
										BlqRef.ScaleFactors = New Scale3d(ScaleX, ScaleY, 1)
										BlqRef.Layer = Ent2.Layer
										BlqRef.Color = Ent2.Color
										BlqRef.Rotation = ImgAngle
										Blq4.AppendEntity(BlqRef)

										Trans.AddNewlyCreatedDBObject(BlqRef, True)
									End Using

									' Erased only after the replacement has taken over its layer,
									' colour, rotation and placement.
									Ent2.Erase()
								End If
							End If
						Next
					End If
				Next

				' Erased after its images are removed from every layout.
				ImageDef.Erase()
				End Using
				Blq3.Dispose()

				SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
				SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Processing [" + SelName + "] ... Done.", True)
			Next

			SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
			SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Committing Transaction ... ", False)
			SupGenSystem.DoEvents()
			' Committed once for all selections; if any step throws, leaving the Using without
			' Commit aborts every change.
			Trans.Commit()
			SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Committing Transaction ... Done.", True)
			SupGenSystem.DoEvents()
		End Using

		Me.Close()

	End Sub

	Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

		Me.Close()

	End Sub

	Private Sub DefAll_Click(sender As Object, e As EventArgs) Handles DefAll.Click

		SupGenForms.SelectAll(Me.DefLst)

	End Sub

	Private Sub DefClr_Click(sender As Object, e As EventArgs) Handles DefClr.Click

		SupGenForms.SelectNone(Me.DefLst)

	End Sub

	Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		Dim ImageExts As List(Of String) = SupExtImage.ImageExtensions()
		Dim CurDb As Database = DocumentManager.MdiActiveDocument.Database

		Using Trans As Transaction = CurDb.TransactionManager.StartTransaction()
			'
			'	Load Section
			'
			Dim ImageDictId As ObjectId = RasterImageDef.GetImageDictionary(CurDb)

			If Not ImageDictId.IsNull Then
				Dim ImageDict As DBDictionary = Trans.GetObject(ImageDictId, OpenMode.ForRead)

				If ImageDict.Count > 0 Then
					For Each Object0 As SysCol.DictionaryEntry In ImageDict
						Dim TmpImageDef As RasterImageDef = Trans.GetObject(Object0.Value, OpenMode.ForRead)
						' Normalises, for example, "photo.png" to "PNG" to match the format of the
						' extension list.
						Dim TmpImageDefExt As String = IoPath.GetExtension(TmpImageDef.SourceFileName).Replace(".", "").ToUpper

						If (ImageExts.Contains(TmpImageDefExt)) Then
							Me.DefLst.Items.Add(Object0.Key.ToString)
						End If
					Next
				End If
			End If
		End Using
		Me.ColTol.Items.Clear()
		'
		'	Load Tolerance Values
		'
		For Idx = 0 To 128
			Me.ColTol.Items.Add(Idx)
		Next

		' Restores the last-used tolerance and method stored under ObjKey, defaulting to 0.
		Me.ColTol.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ColTol", "0")
		Me.OptMth.SelectedIndex = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OptMth", 0)

		' All listed images start selected; Accept stays disabled when nothing qualifies.
		If (Me.DefLst.Items.Count > 0) Then
			Me.DefAll_Click(Nothing, Nothing)
			Me.Accept.Enabled = True
		End If

	End Sub

	Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

		' Help is looked up by the same ObjKey used for the registry settings.
		SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)

	End Sub

End Class
