' Shows a preview of the image file linked to the entity under the cursor. HoverCallBack reads the
' first picked entity inside a short read transaction and takes a file name from its hyperlinks
' or, failing those, from its DSTP_LINK XData. It resolves a relative name against the active
' drawing's full name and loads the file into PicBox, with the path shown in FilLbl. Load hooks
' DocCreated to document creation and calls it once, and Disposed unhooks it.
Imports System.Windows.Forms
Imports IntelliCAD.ApplicationServices
Imports MgdApplication = IntelliCAD.ApplicationServices.Core.Application

Imports Teigha.DatabaseServices

Public Class ImgBrowse
   'ToolBox 使用的 Control 必須另行宣告，不可繼承 Toolpac 中的 ToolCmdBase
   ' 2007 的 UserControl WinUserControl 必須先拉到工作區才會產生出 Designer 檔
   ' 僅 Entity 的 PickFirst 不可作有效的快速選取，須另行技巧：DBObject 連接

#Region " Windows 表單設計工具產生的程式碼 "

   Public Sub New()
      MyBase.New()
      '此為 Windows Form 設計工具所需的呼叫。
      InitializeComponent()
      '在 InitializeComponent() 呼叫之後加入任何初始設定。
   End Sub

    ''' <summary>
    ''' Passed as the topic key when opening help.
    ''' </summary>
    Private ObjKey As String = "ImgLnkBro"

    ''' <summary>
    ''' Matched against the upper-cased last three characters of each candidate name, so only
    ''' three-letter suffixes can match.
    ''' </summary>
    Private ExtLst As List(Of String) = SupExtImage.ImageExtensions()

#End Region

   Private Sub DocActivated(ByVal sender As System.Object, ByVal e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)
   End Sub

   Private Sub DocCreated(ByVal sender As System.Object, ByVal e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)
   End Sub

   Private Sub DocToBeDestroyed(ByVal sender As System.Object, ByVal e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)
      '在釋放文件物件前會觸發的事件，是訂閱 Application 的 DocumentCollectionEventHandler
   End Sub

   Private Sub Help_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
   End Sub


   ' 以  監控懸浮物件的方式動態發現物件，並依物件判斷載入的影像
   ' 圖元--ToolStripStatusLabel，點選後直接開啟？可執行檔仍不妥
   Private Const RegNam As String = "DSTP_LINK"


   Private Sub HoverCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
      Try
         ' Only the first picked path and the first object id in it are used.
         Dim tFullSubPaths() As FullSubentityPath = e.Context().GetPickedEntities
         ' 以下添加判斷懸停機碼者
         If tFullSubPaths.Length > 0 Then
            Dim tFullSubPath As FullSubentityPath = tFullSubPaths(0)
            Using tTransaction As Transaction = SupExtEditor.ActEdt.Document.TransactionManager.StartTransaction
               Dim tEntity As Entity = tTransaction.GetObject(tFullSubPath.GetObjectIds()(0), OpenMode.ForRead)
               ' 搜尋Key或文字
               Dim tFilNamStr As String = ""
               ' Hyperlinks take priority, and XData is read only when the entity has no
               ' hyperlinks and the text of its XData contains RegNam.
               If tEntity.Hyperlinks.Count > 0 Then
                  Using tHyperLinkCollection As HyperLinkCollection = tEntity.Hyperlinks
                     ' 取得第一個型態為檔案者，VB 看錯誤
                     '   即使連結時斷時續的，在弱連結後是否要改變？
                     '   這裏指維持相對資料夾名稱
                     For Each tHyperLink As HyperLink In tHyperLinkCollection
                        ' Names of three characters or fewer are skipped. For "a\b.png" (length
                        ' 7), Substring(4, 3) gives "PNG".
                        If tHyperLink.Name.Length > 3 Then   ' 三大字母
                           Dim tHypExtStr As String = tHyperLink.Name.ToUpper.Substring(tHyperLink.Name.Length - 3, 3)
                           If ExtLst.Contains(tHypExtStr) Then
                              tFilNamStr = tHyperLink.Name
                              Exit For
                           End If
                        End If
                     Next
                  End Using
               ElseIf tEntity.XData IsNot Nothing AndAlso tEntity.XData.ToString.Contains(RegNam) Then
                  ' RegNam的名稱可為註冊名稱或檔案名稱 GetXDataForApplication
                  ' IcXdataAppLnk.vb  mAppLnk.SetLinkName...mAppLnk.GetLinkStringValue
                  ' 已不再存該資料，相繼讀取文件的資料
                  Dim tResBufArr As Array = tEntity.GetXDataForApplication(RegNam).AsArray
                  If tResBufArr.Length > 0 Then
                     For Each tTypedValue As TypedValue In tResBufArr
                        ' Only ASCII-string values (code 1000) are tested, and the first whose
                        ' suffix is in ExtLst wins.
                        If tTypedValue.TypeCode = 1000 Then     ' DxfCode.ExtendedDataAsciiString
                           Dim tHypValStr As String = tTypedValue.Value.ToString
                           If tHypValStr.Length > 3 Then       ' 三大字母
                              Dim tHypExtStr As String = tHypValStr.ToUpper.Substring(tHypValStr.Length - 3, 3)
                              If ExtLst.Contains(tHypExtStr) Then
                                 tFilNamStr = tHypValStr
                                 Exit For
                              End If
                           End If
                        End If
                     Next
                  End If
               End If
               ' 限制讀取影像
               If SupExtStrings.IsValid(tFilNamStr) Then
                  ' 需要轉換為絕對位置，防止反而記錄絕對路徑
                  If SupGenSystem.IsRelativeName(tFilNamStr) Then
                     ' A relative link is resolved against the active drawing's full path, so
                     ' links stay valid when the drawing and its images move together.
                     tFilNamStr = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), tFilNamStr)
                  End If
                  ' A missing file leaves the current preview and label untouched.
                  If IO.File.Exists(tFilNamStr) Then
                     ' The old bitmap is disposed before replacement to release its GDI+
                     ' resources.
                     If PicBox.Image IsNot Nothing Then
                        PicBox.Image.Dispose()
                        PicBox.Image = Nothing
                     End If
                     If IO.Path.GetExtension(tFilNamStr).ToUpper = ".GIF" Then       ' 需要檢測錯誤
                        ' GIF files are loaded directly from the path, so this Bitmap keeps the
                        ' file open while it is shown.
                        PicBox.Image = New Bitmap(tFilNamStr)
                     Else
                        ' Other formats are copied into a new Bitmap so the stream and file can
                        ' close at once. ReadWrite sharing allows opening a file another process
                        ' is writing.
                        Using tFilStm As New IO.FileStream(tFilNamStr, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                           Using tStmImg As Image = Image.FromStream(tFilStm)
                              PicBox.Image = New Bitmap(tStmImg)
                           End Using
                        End Using
                     End If
                     ' Exceptions from any step above are swallowed, so a failed hover never
                     ' reaches the editor. A failure after the dispose can leave PicBox empty.
                     FilLbl.Text = tFilNamStr
                  End If
               End If
            End Using
         End If
      Catch ex As Exception
         ' 容許空亂訊息
      End Try
   End Sub

   Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      AddHandler MgdApplication.DocumentManager.DocumentCreated, AddressOf DocCreated
      ' Called once directly with Nothing arguments for the document already open, so DocCreated
      ' must not rely on sender or e.
      DocCreated(Nothing, Nothing)   ' 實際作用

   End Sub

   Private Sub ImgBrowse_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
      ' Removing the same handler on dispose stops the document manager from calling into a
      ' disposed control.
      RemoveHandler MgdApplication.DocumentManager.DocumentCreated, AddressOf DocCreated
   End Sub

End Class
