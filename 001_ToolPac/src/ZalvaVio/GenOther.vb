Imports ToolPac
Imports System.IO
Imports System.Math

' === Specifiche librerie: inizio ===
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
' === Specifiche librerie: fine ===
Namespace Global.ZalvaVio
Partial Public Module GenOther

    ''' <summary>
    ''' VISTE: Elenco viste
    ''' </summary>
    ''' <returns>Elenco</returns>
    Public Function ViewListX() As List(Of String)

        ' Dichiarazione variabili
        Dim OidVar As ObjectId
        Dim VueLst As New List(Of String)

        Dim CurDrw As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
                Using TblMgr As ViewTable = CurDrw.ViewTableId.GetObject(OpenMode.ForRead)
                    For Each OidVar In TblMgr
                        Using ObjRif As ViewTableRecord = CurTrn.GetObject(OidVar, OpenMode.ForRead)
                            VueLst.Add(ObjRif.Name)
                        End Using
                    Next
                End Using
            End Using
        ' The list follows view table order and is empty when the drawing has no named views.
        Return VueLst

    End Function

    ''' <summary>
    ''' VISTE: Imposta il layout di una vista
    ''' </summary>
    ''' <param name="VueNam">Nome della vista</param>
    ''' <param name="LyoNam">Nome del layout</param>
    ''' <returns>Setta il Layout</returns>
    Public Function ViewSetLayoutX(ByVal VueNam As String, ByVal LyoNam As String) As Boolean
        ' Dichiarazione variabili
        Dim CurTrn As Transaction
        Dim ObjRif As ViewTableRecord
        Dim TblMgr As ViewTable
        Dim BlkTbl As BlockTable
        Dim OidLyo As New ObjectId
        Dim BlkRef As BlockTableRecord
        Dim OidVar As ObjectId
        Dim LayObj As Layout
        Dim OidTbl As ObjectId

        Dim CurDrw As Database = Application.DocumentManager.MdiActiveDocument.Database
            CurTrn = CurDrw.TransactionManager.StartTransaction

            Using CurTrn
                ' Carica layout
                OidTbl = CurDrw.ViewTableId
                TblMgr = OidTbl.GetObject(OpenMode.ForWrite)
                ' The view must already exist under VueNam in the view table.
                ObjRif = CurTrn.GetObject(TblMgr.Item(VueNam), OpenMode.ForWrite)

                OidTbl = CurDrw.BlockTableId
                BlkTbl = OidTbl.GetObject(OpenMode.ForRead)
                For Each OidVar In BlkTbl
                    BlkRef = CurTrn.GetObject(OidVar, OpenMode.ForRead)
                    If BlkRef.IsLayout Then
                        LayObj = CurTrn.GetObject(BlkRef.LayoutId, OpenMode.ForRead)
                        ' Layout names are compared without regard to case. Model space is also a
                        ' layout record, so its layout name can match too.
                        If LayObj.LayoutName.ToUpper = LyoNam.ToUpper Then
                            ' Imposta layout trovato
                            OidLyo = LayObj.ObjectId
                            Exit For
                        End If
                    End If
                Next
                ' When no layout name matches, OidLyo keeps its default null id and that value is
                ' still written to the view.
                ObjRif.Layout = OidLyo
                ' Termina transizione
                CurTrn.Commit()
                ViewSetLayoutX = True
            End Using

    End Function

#Region "Dimensioni"

    ''' <summary>
    ''' Restituisce l'entità MTEXT di un gruppo dimensione
    ''' </summary>
    ''' <param name="ObjHnd">Handle entità</param>
    ''' <returns>Handle entità<br/>
    ''' -1 = entità non trovata</returns>
    Public Function DimGetMtextX(ByVal ObjHnd As Long) As Long

        ' Dichiarazione variabili
        Dim CurDrw As Database
        Dim RecBlk As BlockTableRecord
        Dim BlkTbl As BlockTable
        Dim OidEnt As ObjectId
        Dim ObjEnt As Entity
        Dim CadDim As Dimension

        ' Imposta ritorno
        DimGetMtextX = -1

        ' ObjHnd must be the handle of a dimension in the active drawing.
        CurDrw = Application.DocumentManager.MdiActiveDocument.Database
        Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            BlkTbl = CurTrn.GetObject(CurDrw.BlockTableId, OpenMode.ForRead)

            ' Carica dimensione
            CadDim = CurTrn.GetObject(CurDrw.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead)

            ' Carica blocco dimensione
            RecBlk = CurTrn.GetObject(CadDim.DimBlockId, OpenMode.ForRead)

            ' Scorre tutte le entità
            For Each OidEnt In RecBlk
                ' Carica oggetto
                ObjEnt = CurTrn.GetObject(OidEnt, OpenMode.ForRead)

                ' Verifica se è un Mtext
                If ObjEnt.GetType.Name = "MText" Then
                    ' The first entity whose type name is exactly MText wins and its handle is
                    ' returned; otherwise -1 stays.
                    DimGetMtextX = ObjEnt.Handle.Value
                    Exit For
                End If
            Next
        End Using

    End Function

#End Region
#Region "Immagini"

    ''' <summary>
    ''' INSERIMENTI: Importa immagine
    ''' </summary>
    ''' <param name="DrwSpc">Spazio di disegno</param>
    ''' <param name="WrkDat">Struttura dati</param>
    ''' <returns>Handle entità<br/>
    ''' -1 = immagine non creata o errore</returns>
    ''' <revisionHistory>
    ''' <revision date="13/02/2022">
    ''' Eliminata selezione SpzDis obsoleto
    ''' </revision>
    ''' </revisionHistory>
    Function ImageAddX(ByVal DrwSpc As String,
                       ByVal WrkDat As GenTypeDef.DsImageX) As Long

        ' Dichiarazione variabili
        Dim CurDrw As Database

        ' Inizializzazione
        ImageAddX = -1

        ' Imposta ritorno
        CurDrw = Application.DocumentManager.MdiActiveDocument.Database
        ' Carica blocco
        Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            ' Inserimento
            Dim ImgOid As ObjectId = ImageAddX(CurDrw, CurTrn, GetBlockRecordX(CurDrw, CurTrn, DrwSpc, OpenMode.ForWrite), WrkDat)
            If Not ImgOid.IsNull Then
                ImageAddX = ImgOid.Handle.Value

                ' Termina transizione
                CurTrn.Commit()
            End If
        End Using

    End Function

    ''' <summary>
    ''' INSERIMENTI: Importa immagine
    ''' </summary>
    ''' <param name="DatBas">Oggetto database</param>
    ''' <param name="TrnAct">Oggetto transizione</param>
    ''' <param name="BlkRec">Cartella simboli</param>
    ''' <param name="WrkDat">Struttura dati</param>
    ''' <returns>Handle entità<br/></returns>
    ''' <revisionHistory>
    ''' <revision date="29/10/2023">
    ''' Migliorata la verifica di file non andato a buon fine
    ''' </revision>
    ''' </revisionHistory>
    Function ImageAddX(ByRef DatBas As Database,
                       ByRef TrnAct As Transaction,
                       ByRef BlkRec As BlockTableRecord,
                       ByVal WrkDat As GenTypeDef.DsImageX) As ObjectId


        ' Inizializzazione
        ImageAddX = ObjectId.Null

        ' Crea oggetto
        If IO.File.Exists(WrkDat.ImgFil) Then
            Try
                ' Inizializza dizionario generale oggetti immagine
                Dim IDef As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
                Dim DImage As DBDictionary
                ' The drawing-wide image dictionary is created only when the drawing has none yet.
                If IDef.IsNull Then
                    IDef = RasterImageDef.CreateImageDictionary(DatBas)
                End If
                DImage = TrnAct.GetObject(IDef, OpenMode.ForWrite)

                ' Verifica se immagine racchiusa in dizionario
                Dim NumFil As String = UCase(Path.GetFileNameWithoutExtension(WrkDat.ImgFil))
                Dim RDef As RasterImageDef = Nothing
                Dim DidTmp As ObjectId = ObjectId.Null
                If DImage.Contains(NumFil) Then
                    ' Carica immagine
                    DidTmp = DImage.GetAt(NumFil)
                    RDef = TrnAct.GetObject(DidTmp, OpenMode.ForWrite)

                Else
                    ' Crea immagine mancante in dizionario generale oggetti immagine
                    ' N.B. "RasterService" apre il dialogo immagine -> Non ci siamo.
                    RDef = New RasterImageDef()
                    RDef.SourceFileName = WrkDat.ImgFil
                    ' SetAt adds the new definition under the key and returns the id the image
                    ' will reference. Load then reads the file so its pixel size and resolution
                    ' are available for the scale computation.
                    DidTmp = DImage.SetAt(NumFil, RDef)
                    RDef.Load()
                    TrnAct.AddNewlyCreatedDBObject(RDef, True)
                End If

                ' Crea immagine
                Using MyObjRsz As New RasterImage
                    ' DidTmp is the dictionary entry of the definition, whether it was found or
                    ' just created.
                    MyObjRsz.ImageDefId = DidTmp

                    ' Calcolo dimensioni
                    If WrkDat.Scale > 0 Then
                        ' The size is taken from the image only when Scale is positive. With Scale
                        ' 0 or less, Width and Height from WrkDat are used as given.
                        RDef = TrnAct.GetObject(DidTmp, OpenMode.ForRead)
                        ' Size is in pixels, and 25.4 divided by millimetres per pixel gives
                        ' pixels per inch, so the result is the image size in inches times Scale.
                        ' Example: 1000 pixels at 0.254 mm per pixel is 100 pixels per inch, so 10
                        ' units wide at Scale 1 and 20 at Scale 2. A resolution of 0 makes the
                        ' divisor infinite and the size 0.
                        WrkDat.Width = ((RDef.Size.X) / (25.4 / RDef.ResolutionMMPerPixel.X)) * WrkDat.Scale
                        WrkDat.Height = ((RDef.Size.Y) / (25.4 / RDef.ResolutionMMPerPixel.Y)) * WrkDat.Scale
                    End If

                    ' Posizione
                    Dim P0 As New Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)

                    ' Calcola vettori assi (con rotazione)
                    Dim UVc As Vector3d
                    Dim VVc As Vector3d
                    Dim RaD As Double
                    Dim XVl As Double
                    Dim YVl As Double
                    ' Rotate is taken in degrees here. Exactly 0 skips the trigonometry and keeps
                    ' the axes along X and Y.
                    If WrkDat.Rotate = 0 Then

                        ' Senza rotazione
                        UVc = New Vector3d(WrkDat.Width, 0, 0)
                        VVc = New Vector3d(0, WrkDat.Height, 0)
                    Else

                        ' Calcola coordinate assi con rotazione
                        RaD = SupGenMath.Deg2Rad(WrkDat.Rotate)

                        ' Asse orizzontale
                        XVl = Cos(RaD) * WrkDat.Width - Sin(RaD) * 0.0
                        YVl = Sin(RaD) * WrkDat.Width + Cos(RaD) * 0.0
                        UVc = New Vector3d(XVl, YVl, 0)

                        ' Asse verticale
                        XVl = Cos(RaD) * 0.0 - Sin(RaD) * WrkDat.Height
                        YVl = Sin(RaD) * 0.0 + Cos(RaD) * WrkDat.Height
                        VVc = New Vector3d(XVl, YVl, 0)
                    End If
                    ' The lengths of U and V become the drawn width and height, and P0 is the
                    ' origin of the image.
                    With MyObjRsz

                        ' Carica entità
                        .Orientation = New CoordinateSystem3d(P0, UVc, VVc)
                        .LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
                        .ImageTransparency = WrkDat.UseTrn

                        ' Aggiunge oggetto
                        BlkRec.AppendEntity(MyObjRsz)
                        TrnAct.AddNewlyCreatedDBObject(MyObjRsz, True)
                        ' The definition is associated only after the entity has been appended and
                        ' registered, so both objects are in the database when they are linked.
                        MyObjRsz.AssociateRasterDef(RDef)
                        MyObjRsz.DisplayOptions = ImageDisplayOptions.Show Or ImageDisplayOptions.ShowUnAligned
                        MyObjRsz.ShowImage = True
                        MyObjRsz.ImageTransparency = WrkDat.UseTrn
                        ' Ritorna oggetto
                        Return .ObjectId
                    End With
                End Using
            Finally
            End Try
        End If

    End Function

#End Region
#Region "Inserimenti"

    ''' <summary>
    ''' INSERTMENTI: Aggiunta di un inserimento
    ''' (Solo in PaperSpace, ModelSpace o layout)
    ''' </summary>
    ''' <param name="DrwSpc">Spazio di inserimento</param>
    ''' <param name="WrkDat">Oggetto gestione inserimento</param>
    ''' <param name="AttDic">Coppie di gestione attributi</param>
    ''' <returns>Handle del blocco dinamico creato<br/>
    ''' 0 = blocco non creato<br/>
    ''' -1 = errore</returns>
    ''' <revisionHistory>
    ''' <revision date="13/02/2022">
    ''' Eliminata selezione SpzDis obsoleto
    ''' </revision>
    ''' </revisionHistory>
    Function InsertAddX(ByVal DrwSpc As String,
                        ByVal WrkDat As GenTypeDef.DsInsertX,
                        Optional ByVal AttDic As Dictionary(Of String, String) = Nothing) As Long

        ' Dichiarazione variabili
        Dim CurDrw As Database

        ' Inizializzazione
        InsertAddX = -1

        ' Imposta ritorno
        CurDrw = Application.DocumentManager.MdiActiveDocument.Database
        ' Carica blocco
        Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            ' Inserimento
            InsertAddX = InsertAddX(CurDrw, CurTrn, GetBlockRecordX(CurDrw, CurTrn, DrwSpc, OpenMode.ForWrite), WrkDat, AttDic).Handle.Value

            ' Termina transizione
            CurTrn.Commit()
        End Using

    End Function

    ''' <summary>
    ''' INSERIMENTI: Aggiunta di un inserimento
    ''' </summary>
    ''' <param name="DatBas">Oggetto database</param>
    ''' <param name="TrnAct">Oggetto transizione</param>
    ''' <param name="BlkRec">Cartella simboli</param>
    ''' <param name="WrkDat">Oggetto gestione inserimento</param>
    ''' <param name="AttDic">Coppie di gestione attributi</param>
    ''' <returns>Handle del blocco dinamico creato<br/></returns>
    Function InsertAddX(ByRef DatBas As Database,
                        ByRef TrnAct As Transaction,
                        ByRef BlkRec As BlockTableRecord,
                        ByVal WrkDat As GenTypeDef.DsInsertX,
                        Optional ByVal AttDic As Dictionary(Of String, String) = Nothing) As ObjectId

        ' Dichiara variabili
        Dim InsBlk As BlockTableRecord
        Dim InsTbl As BlockTable
        Dim InsPnt As Point3d
        Dim OidSel As ObjectId
        Dim BlkEnt As Entity

        ' Inizializzazione
        InsertAddX = ObjectId.Null

        ' Carica struttura
        InsTbl = DatBas.BlockTableId.GetObject(OpenMode.ForRead, False)
        ' The block must already be defined under BlkNam. Its definition is read to copy the
        ' attribute definitions.
        InsBlk = InsTbl(WrkDat.BlkNam).GetObject(OpenMode.ForRead, False)
        InsPnt = New Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)

        ' Costruisce inserimento
        Using BlkRfr As New BlockReference(InsPnt, InsTbl(WrkDat.BlkNam))
            With BlkRfr
                ' Defaults are applied first so that the layer, colour, scale and rotation set
                ' next override them.
                .SetDatabaseDefaults(DatBas)
                .ScaleFactors = New Scale3d(WrkDat.Scale.X, WrkDat.Scale.Y, WrkDat.Scale.Z)
                .LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
                .Color = Value2Color(WrkDat.Color)
                ' BlockReference.Rotation is in radians and the value is passed through unchanged,
                ' unlike ImageAddX, which converts from degrees.
                .Rotation = WrkDat.Rotate
                ' The reference is appended and registered before any attribute is added, so
                ' attributes are attached to a reference already in the database.
                BlkRec.AppendEntity(BlkRfr)
                TrnAct.AddNewlyCreatedDBObject(BlkRfr, True)

                ' Imposta attributi
                If InsBlk.HasAttributeDefinitions Then
                    ' Scorre oggetti blocco ricavando gli attributi
                    For Each OidSel In InsBlk
                        BlkEnt = TrnAct.GetObject(OidSel, OpenMode.ForWrite)
                        If TypeOf (BlkEnt) Is AttributeDefinition Then
                            Using BrfDef As AttributeDefinition = BlkEnt
                                Using BrfRef As New AttributeReference
                                    ' AttDic is searched with the upper-cased tag, so its keys
                                    ' must be upper-case. A missing key or a Nothing value keeps
                                    ' the default text of the definition.
                                    With BrfRef
                                        .SetDatabaseDefaults(DatBas)
                                        ' The block transform already holds the position, scale
                                        ' and rotation set above, so each attribute is placed,
                                        ' turned and scaled with the reference.
                                        .SetAttributeFromBlock(BrfDef, BlkRfr.BlockTransform)

                                        ' Imposta eventuale testo
                                        If AttDic IsNot Nothing AndAlso
                                               AttDic.ContainsKey(BrfRef.Tag.ToUpper) AndAlso
                                               AttDic.Item(BrfRef.Tag.ToUpper) IsNot Nothing Then .TextString = AttDic.Item(BrfRef.Tag.ToUpper)

                                        ' Aggiunta attributo
                                        BlkRfr.AttributeCollection.AppendAttribute(BrfRef)
                                        TrnAct.AddNewlyCreatedDBObject(BrfRef, True)
                                    End With
                                End Using
                            End Using
                        End If
                    Next
                End If

                ' Ritorna oggetto
                InsertAddX = .ObjectId
            End With
        End Using

    End Function

    ''' <summary>
    ''' INSERIMENTO: Cancellazione degli inserimenti di un determinato blocco
    ''' </summary>
    ''' <param name="BlkNam">Nome del blocco da eliminare</param>
    ''' <returns>TRUE/FALSE<para/>
    ''' </returns>
    Function InsertDeleteAll(BlkNam As String) As Boolean


        ' Inizializzazione
        InsertDeleteAll = False

        ' Controllo
        If Not SupExtStrings.IsValid(BlkNam) Then Exit Function

        ' An invalid name has already returned False before any transaction is opened.
        Dim CurDrw As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            ' Dichiara variabili
            Dim EdtObj As Editor
            Dim PmtRes As PromptSelectionResult
            ' A bound of 1 gives two slots: entity type and block name.
            Dim FlrDxf(1) As TypedValue
            Dim SelObj As SelectionSet
            Dim SelOid() As ObjectId
            Dim CadOid As ObjectId
            Dim BlkEnt As Entity

            ' Inizializza variabili
            EdtObj = Application.DocumentManager.MdiActiveDocument.Editor
            Try

                ' Imposta filtri
                FlrDxf(0) = New TypedValue(0, "INSERT")
                ' Group 0 limits the selection to block references and group 2 to the given block
                ' name. Selection filter strings are matched as wildcard patterns, so characters
                ' such as * in BlkNam widen the match.
                FlrDxf(1) = New TypedValue(2, BlkNam)

                ' Selezione tutti gli oggetti del tipo richiesto
                PmtRes = EdtObj.SelectAll(New SelectionFilter(FlrDxf))

                ' Verifica se selezione andata a buon fine
                If PmtRes.Status = PromptStatus.OK Then

                    ' Trasferisce risultati in struttura
                    SelObj = PmtRes.Value
                    SelOid = SelObj.GetObjectIds
                    For Each CadOid In SelOid
                        BlkEnt = CurTrn.GetObject(CadOid, OpenMode.ForWrite, True)
                        BlkEnt.Erase()
                    Next
                    ' Commit runs only after a successful selection. With no match the status is
                    ' not OK, the transaction ends without Commit and False is returned.
                    CurTrn.Commit()
                    Return True

                End If

            Finally

            End Try
        End Using

    End Function

    ''' <summary>
    ''' INSERIMENTI: EXPLODE Entità
    ''' (Solo in PaperSpace, ModelSpace o layout)
    ''' </summary>
    ''' <param name="ObjHnd">Handle dell'entità</param>
    ''' <returns>TRUE/FALSE<para/></returns>
    ''' <revisionHistory>
    ''' <revision date="13/02/2022">
    ''' Eliminata selezione SpzDis obsoleto
    ''' </revision>
    ''' </revisionHistory>
    Function InsertExplodeX(ByVal ObjHnd As Long) As Boolean

        ' Dichiarazione variabili
        Dim CurDrw As Database

        ' Inizializzazione
        InsertExplodeX = False

        CurDrw = Application.DocumentManager.MdiActiveDocument.Database
        ' The handle must belong to a block reference in the active drawing.
        Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            ' Carica inserimento
            Dim BlkRef As BlockReference = CurDrw.GetObjectId(False, New Handle(ObjHnd), 0).GetObject(OpenMode.ForWrite)

            ' Esplode inserimento
            BlkRef.ExplodeToOwnerSpace()
            ' ExplodeToOwnerSpace adds the pieces to the space that owns the reference. Erasing
            ' the reference afterwards leaves only the pieces; otherwise the original would remain
            ' on top of them.
            BlkRef.Erase()

            ' Ritorna
            InsertExplodeX = True

            ' Termina transizione
            CurTrn.Commit()
        End Using

    End Function

    ''' <summary>
    ''' INSERIMENTI: Restituisce i valori usati come FILTRO
    ''' (Solo in PaperSpace, ModelSpace o layout)
    ''' </summary>
    ''' <param name="ObjHnd">Handle dell'entità</param>
    ''' <param name="WrkDat">Oggetto gestione inserimento</param>
    ''' <param name="AttCol">Coppie di gestione attributi</param>
    ''' <returns>TRUE/FALSE<para/></returns>
    ''' <revisionHistory>
    ''' <revision date="13/02/2022">
    ''' Eliminata selezione SpzDis obsoleto
    ''' </revision>
    ''' </revisionHistory>
    Function InsertGetX(ByVal ObjHnd As Long,
                        ByRef WrkDat As GenTypeDef.DsInsertX,
                        Optional ByRef AttCol As Dictionary(Of String, String) = Nothing) As Boolean

        ' Dichiarazione variabili
        Dim CurDrw As Database

        ' Set dictionary
        Dim AttTmp As New Dictionary(Of String, String)

        ' Inizializzazione
        InsertGetX = False

        ' Imposta ritorno
        CurDrw = Application.DocumentManager.MdiActiveDocument.Database
        ' Only reads, so ending the transaction without Commit changes nothing.
        Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            ' Carica dati
            Return InsertGetX(CurDrw, CurTrn, CurDrw.GetObjectId(False, New Handle(ObjHnd), 0), WrkDat, AttCol)
        End Using

    End Function

    ''' <summary>
    ''' INSERIMENTI: Restituisce i valori usati come FILTRO
    ''' (Solo in PaperSpace, ModelSpace o layout)
    ''' </summary>
    ''' <param name="DatBas">Oggetto database</param>
    ''' <param name="TrnAct">Oggetto transizione</param>
    ''' <param name="InsOid">Object id dell'entità</param>
    ''' <param name="WrkDat">Oggetto gestione inserimento</param>
    ''' <param name="AttCol">Coppie gestione attributi (versione STRING)</param>
    ''' <returns>TRUE/FALSE<para/></returns>
    ''' <revisionHistory>
    ''' <revision date="05/02/2022">
    ''' Resa generica con DIZIONARIO attributi
    ''' </revision>
    ''' <revision date="13/02/2022">
    ''' Eliminata selezione SpzDis obsoleto
    ''' </revision>
    ''' </revisionHistory>
    Function InsertGetX(ByRef DatBas As Database,
                        ByRef TrnAct As Transaction,
                        ByVal InsOid As ObjectId,
                        ByRef WrkDat As GenTypeDef.DsInsertX,
                        Optional ByRef AttCol As Dictionary(Of String, String) = Nothing) As Boolean

        ' Dichiara variabili
        Dim InsBlk As BlockTableRecord
        Dim BlkRef As BlockReference
        Dim AnoBlk As BlockTableRecord
        Dim AttCls As AttributeCollection
        Dim OidAtt As ObjectId
        Dim RefAtt As AttributeReference

        ' Inizializzazione
        InsertGetX = False

        ' Apre il record di definizione del blocco (sempre)
        BlkRef = TrnAct.GetObject(InsOid, OpenMode.ForRead, False, True)
        InsBlk = TrnAct.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead, False)

        ' Only records whose runtime type is exactly BlockTableRecord are read. Otherwise the
        ' function returns False and leaves WrkDat as it was.
        If InsBlk.GetType.Name = "BlockTableRecord" Then

            ' Carica record di definizione
            If BlkRef.IsDynamicBlock Then
                ' For a dynamic block the reference points to an anonymous record. BlkNam gets the
                ' dynamic definition name and AnoNam the anonymous record name actually used.
                AnoBlk = TrnAct.GetObject(BlkRef.DynamicBlockTableRecord, OpenMode.ForRead, False)
                WrkDat.BlkNam = AnoBlk.Name
                WrkDat.AnoNam = InsBlk.Name
            Else
                WrkDat.BlkNam = InsBlk.Name
                ' Static blocks have no anonymous record, so AnoNam is cleared.
                WrkDat.AnoNam = ""
            End If

            ' Carica variabili aggiuntive
            WrkDat.Color = Color2Value(BlkRef.Color)
            WrkDat.InsPnt.X = BlkRef.Position.X
            WrkDat.InsPnt.Y = BlkRef.Position.Y
            WrkDat.InsPnt.Z = BlkRef.Position.Z
            WrkDat.Layer = BlkRef.Layer
            WrkDat.Scale.X = BlkRef.ScaleFactors.X
            WrkDat.Scale.Y = BlkRef.ScaleFactors.Y
            WrkDat.Scale.Z = BlkRef.ScaleFactors.Z
            ' Rotation is copied in radians, the unit BlockReference uses, matching what
            ' InsertAddX writes.
            WrkDat.Rotate = BlkRef.Rotation
            WrkDat.HasAtt = CType(IIf(BlkRef.AttributeCollection.Count > 0, True, False), Boolean)
            WrkDat.Handle = InsOid.Handle.Value

            ' Verifica se tenere conto degli attributi
            If BlkRef.AttributeCollection.Count > 0 Then
                ' Carica attributi
                AttCol = New Dictionary(Of String, String)
                AttCls = BlkRef.AttributeCollection
                For Each OidAtt In AttCls
                    ' Carica attributo
                    RefAtt = TrnAct.GetObject(OidAtt, OpenMode.ForRead)

                    ' Imposta dati attributo
                    If AttCol.ContainsKey(RefAtt.Tag.ToUpper) Then
                        ' Tags are upper-cased, so tags that repeat or differ only by case are
                        ' merged by appending text with no separator. Example: values A and B
                        ' under tag Id give ID = AB.
                        AttCol(RefAtt.Tag.ToUpper) &= RefAtt.TextString
                    Else
                        AttCol.Add(RefAtt.Tag.ToUpper, RefAtt.TextString)
                    End If
                Next
            End If

            ' Ritorna
            Return True
        End If

    End Function

    ''' <summary>
    ''' INSERIMENTI: Restituisce il NOME
    ''' (Solo in PaperSpace, ModelSpace o layout)
    ''' </summary>
    ''' <param name="ObjHnd">Handle dell'entità</param>
    ''' <returns>NOME<c>String.length &gt; 0</c>: Inserimento trovato</returns>
    ''' <revisionHistory>
    ''' <revision date="13/02/2022">
    ''' Eliminata selezione SpzDis obsoleto
    ''' </revision>
    ''' </revisionHistory>
    Function InsertNameX(ByVal ObjHnd As Long) As String

        ' Dichiarazione variabili
        Dim CurDrw As Database

        ' Inizializzazione
        InsertNameX = ""

        CurDrw = Application.DocumentManager.MdiActiveDocument.Database
        Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            Dim RecBlk As BlockTableRecord
            Dim BlkRef As BlockReference

            ' Carica inserimento
            BlkRef = CurDrw.GetObjectId(False, New Handle(ObjHnd), 0).GetObject(OpenMode.ForRead)
            RecBlk = CurTrn.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead)
            ' For a dynamic block this is the record the reference actually uses, which can be
            ' anonymous; InsertGetX reports the dynamic definition name instead. A record of
            ' another runtime type returns an empty string.
            If RecBlk.GetType.Name = "BlockTableRecord" Then InsertNameX = RecBlk.Name
        End Using

    End Function

    ''' <summary>
    ''' INSERIMENTI: Converte un inserimento dinamico in statico
    ''' (Solo in PaperSpace, ModelSpace o layout)
    ''' </summary>
    ''' <param name="ObjHnd">Handle dell'entità</param>
    ''' <revisionHistory>
    ''' <revision date="13/02/2022">
    ''' Eliminata selezione SpzDis obsoleto
    ''' </revision>
    ''' </revisionHistory>
    Sub InsertMakeStaticX(ByVal ObjHnd As Long)

        ' Apre record
        Dim CurDrw As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            Dim BlkRef As BlockReference = CurDrw.GetObjectId(False, New Handle(ObjHnd), 0).GetObject(OpenMode.ForWrite)

            ' Conversione
            BlkRef.ConvertToStaticBlock()

            ' Termina transizione
            CurTrn.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' INSERTMENTI: Modifica un inserimento
    ''' (Solo in PaperSpace, ModelSpace o layout)
    ''' </summary>
    ''' <param name="ObjHnd">Handle dell'entità</param>
    ''' <param name="WrkDat">Oggetto gestione inserimento</param>
    ''' <param name="AttCol">Coppie di gestione attributi</param>
    ''' <param name="AttOnl">Indica se prendere in considerazione i soli attributi</param>
    ''' <returns>TRUE/FALSE<para/></returns>
    Function InsertUpdateX(ByVal ObjHnd As Long,
                           ByVal WrkDat As GenTypeDef.DsInsertX,
                           Optional ByVal AttCol As Dictionary(Of String, String) = Nothing,
                           Optional ByVal AttOnl As Boolean = False) As Boolean

        ' Dichiarazione variabili
        Dim CurDrw As Database

        ' Inizializzazione
        InsertUpdateX = False

        CurDrw = Application.DocumentManager.MdiActiveDocument.Database
        ' Commit runs whatever the inner call returns, so changes it made before returning False
        ' are kept.
        Using CurTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            ' Modifica
            InsertUpdateX = ToolPac.GenOther.InsertUpdateX(CurDrw, CurTrn, CurDrw.GetObjectId(False, New Handle(ObjHnd), 0), WrkDat, AttCol, AttOnl)

            ' Termina transizione
            CurTrn.Commit()
        End Using

    End Function

#End Region

End Module
End Namespace
