Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Colors

Partial Module Module1_h

    ''' <summary>
    ''' Scans every block reference carrying ElneVo data in the active drawing. It sets
    ''' GLOBAL_NAZIV_OKNA from a block typed "REVIZIJSKO OKNO" whose owner code equals oib_ob.
    ''' </summary>
    Public Sub ocitaj_podatke_ro(ByVal oib_ob As String, lejer As String)


        ' Every read goes to the drawing that is active when the method is called; no document is
        ' passed in, so a call made while another drawing is active reads that drawing.
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' db serves only to start the transaction; the selection itself goes through the editor.
        Dim db As Database = doc.Database

        ' The transaction is only used to open entities for reading; nothing is changed or added
        ' through it, so the commit at the end leaves the drawing as it was.
        Using tr As Transaction = db.TransactionManager.StartTransaction
            ' The empty collection is a placeholder that is replaced by the selected ids when the
            ' selection succeeds.
            Dim acObjIdColl As New ObjectIdCollection
            ' A selection filter combines its entries with AND, so both conditions set below must
            ' hold for a block to be picked.
            Dim acTypValAr(0 To 1) As TypedValue

            ' Matching on the application name alone picks any entity that has an ElneVo group,
            ' whatever that group holds; the field values are checked later, block by block.
            acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 0)
            ' The DXF start code INSERT limits the selection to block references, so an ElneVo
            ' entity of any other type is never seen by this method.
            acTypValAr.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 1)

            Dim acSelFtr As SelectionFilter = New SelectionFilter(acTypValAr)
            ' The editor comes from the active document again; it is the same document as doc as
            ' long as the active drawing does not change during the call.
            Dim acEd As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ' SelectAll searches the whole drawing without prompting the user and applies only the
            ' filter, so matching blocks on any layer are picked.
            Dim Res As PromptSelectionResult = acEd.SelectAll(acSelFtr)

            ' When nothing matches the filter the status is not OK. Then nothing is read and every
            ' global keeps its previous value.
            If Res.Status = PromptStatus.OK Then
                Dim SS As SelectionSet
                SS = Res.Value
                ' The order of the ids taken here is the order the loop visits blocks in, and that
                ' order decides which of several matching blocks sets the name last.
                acObjIdColl = New ObjectIdCollection(SS.GetObjectIds())

                ' The loop variable is typed Object, so each ObjectId is boxed here and converted
                ' back when it is passed to GetObject.
                For Each acObjId As Object In acObjIdColl
                    ' All thirty fields are reset to "0" for each block, so no value leaks from
                    ' the previous block; a block whose buffer has only 4 items fills F0 to F2 and
                    ' keeps F3 to F29 at "0".
                    Dim vrijednost_XDATA_F0 As String = "0"
                    Dim vrijednost_XDATA_F1 As String = "0"
                    Dim vrijednost_XDATA_F2 As String = "0"
                    Dim vrijednost_XDATA_F3 As String = "0"
                    Dim vrijednost_XDATA_F4 As String = "0"
                    Dim vrijednost_XDATA_F5 As String = "0"
                    Dim vrijednost_XDATA_F6 As String = "0"
                    Dim vrijednost_XDATA_F7 As String = "0"
                    Dim vrijednost_XDATA_F8 As String = "0"
                    Dim vrijednost_XDATA_F9 As String = "0"
                    Dim vrijednost_XDATA_F10 As String = "0"
                    Dim vrijednost_XDATA_F11 As String = "0"
                    Dim vrijednost_XDATA_F12 As String = "0"
                    Dim vrijednost_XDATA_F13 As String = "0"
                    Dim vrijednost_XDATA_F14 As String = "0"
                    Dim vrijednost_XDATA_F15 As String = "0"
                    Dim vrijednost_XDATA_F16 As String = "0"
                    Dim vrijednost_XDATA_F17 As String = "0"
                    Dim vrijednost_XDATA_F18 As String = "0"
                    Dim vrijednost_XDATA_F19 As String = "0"
                    Dim vrijednost_XDATA_F20 As String = "0"
                    Dim vrijednost_XDATA_F21 As String = "0"
                    Dim vrijednost_XDATA_F22 As String = "0"
                    Dim vrijednost_XDATA_F23 As String = "0"
                    Dim vrijednost_XDATA_F24 As String = "0"
                    Dim vrijednost_XDATA_F25 As String = "0"
                    Dim vrijednost_XDATA_F26 As String = "0"
                    Dim vrijednost_XDATA_F27 As String = "0"
                    Dim vrijednost_XDATA_F28 As String = "0"
                    Dim vrijednost_XDATA_F29 As String = "0"

                    ' GetObject returns a DBObject, which is assigned here to Entity; opening it
                    ' ForRead means the block cannot be changed through this reference.
                    Dim acEnt As Entity = tr.GetObject(acObjId, OpenMode.ForRead)

                    ' The filter already restricts the selection to INSERT, so this test only
                    ' guards the later reads; any other type found would be skipped without
                    ' reading.
                    If (TypeOf (acEnt) Is ZwSoft.ZwCAD.DatabaseServices.BlockReference) Then
                        Dim brojac As Integer = 0
                        ' Only the ElneVo group is returned, with the application name as its
                        ' first item, which is why the counter below discards item 0.
                        Dim Buffer As ResultBuffer = acEnt.GetXDataForApplication("ElneVo") 'dohvaća svu listu
                        ' A block without ElneVo data ends the whole scan here. The transaction is
                        ' disposed without commit and no later block is read, so GLOBAL_NAZIV_OKNA
                        ' keeps whatever an earlier block set.
                        If Buffer Is Nothing Then
                            tr.Dispose()
                            Exit Sub
                        End If

                        ' Item 0 of the returned buffer is the application name, so counting
                        ' starts at 0 and buffer item n+1 lands in F<n>. F0 is item 1, and items
                        ' past 30 are dropped. Fields that a short buffer lacks keep their "0"
                        ' start value.
                        Dim Iterator As ResultBufferEnumerator = Buffer.GetEnumerator
                        ' Items are visited in stored order, and the field a value lands in
                        ' depends only on its position, never on its type code.
                        While Iterator.MoveNext
                            Dim acTypVal As TypedValue = Iterator.Current
                            'OIB vlasnika cijevi, 1 index
                            If brojac = 1 Then
                                vrijednost_XDATA_F0 = acTypVal.Value.ToString
                            End If
                            ' Item 2, F1, is the type text; the manhole test below needs it to
                            ' equal "REVIZIJSKO OKNO" exactly, and that text holds neither
                            ' separator, so the passes leave it alone.
                            If brojac = 2 Then
                                vrijednost_XDATA_F1 = acTypVal.Value.ToString
                            End If
                            If brojac = 3 Then
                                vrijednost_XDATA_F2 = acTypVal.Value.ToString
                            End If
                            If brojac = 4 Then
                                vrijednost_XDATA_F3 = acTypVal.Value.ToString
                            End If
                            ' Item 5, F4, is the value copied into GLOBAL_NAZIV_OKNA; a name
                            ' containing a comma or a period has it swapped to the culture's
                            ' separator before it is copied.
                            If brojac = 5 Then
                                vrijednost_XDATA_F4 = acTypVal.Value.ToString
                            End If
                            If brojac = 6 Then
                                vrijednost_XDATA_F5 = acTypVal.Value.ToString
                            End If
                            If brojac = 7 Then
                                vrijednost_XDATA_F6 = acTypVal.Value.ToString
                            End If
                            If brojac = 8 Then
                                vrijednost_XDATA_F7 = acTypVal.Value.ToString
                            End If
                            If brojac = 9 Then
                                vrijednost_XDATA_F8 = acTypVal.Value.ToString
                            End If
                            If brojac = 10 Then
                                vrijednost_XDATA_F9 = acTypVal.Value.ToString
                            End If
                            If brojac = 11 Then
                                vrijednost_XDATA_F10 = acTypVal.Value.ToString
                            End If
                            If brojac = 12 Then
                                vrijednost_XDATA_F11 = acTypVal.Value.ToString
                            End If
                            If brojac = 13 Then
                                vrijednost_XDATA_F12 = acTypVal.Value.ToString
                            End If
                            If brojac = 14 Then
                                vrijednost_XDATA_F13 = acTypVal.Value.ToString
                            End If
                            If brojac = 15 Then
                                vrijednost_XDATA_F14 = acTypVal.Value.ToString
                            End If
                            If brojac = 16 Then
                                vrijednost_XDATA_F15 = acTypVal.Value.ToString
                            End If
                            If brojac = 17 Then
                                vrijednost_XDATA_F16 = acTypVal.Value.ToString
                            End If
                            If brojac = 18 Then
                                vrijednost_XDATA_F17 = acTypVal.Value.ToString
                            End If
                            If brojac = 19 Then
                                vrijednost_XDATA_F18 = acTypVal.Value.ToString
                            End If
                            If brojac = 20 Then
                                vrijednost_XDATA_F19 = acTypVal.Value.ToString
                            End If
                            If brojac = 21 Then
                                vrijednost_XDATA_F20 = acTypVal.Value.ToString
                            End If
                            If brojac = 22 Then
                                vrijednost_XDATA_F21 = acTypVal.Value.ToString
                            End If
                            If brojac = 23 Then
                                vrijednost_XDATA_F22 = acTypVal.Value.ToString
                            End If
                            If brojac = 24 Then
                                vrijednost_XDATA_F23 = acTypVal.Value.ToString
                            End If
                            If brojac = 25 Then
                                vrijednost_XDATA_F24 = acTypVal.Value.ToString
                            End If
                            If brojac = 26 Then
                                vrijednost_XDATA_F25 = acTypVal.Value.ToString
                            End If
                            If brojac = 27 Then
                                vrijednost_XDATA_F26 = acTypVal.Value.ToString
                            End If
                            If brojac = 28 Then
                                vrijednost_XDATA_F27 = acTypVal.Value.ToString
                            End If
                            If brojac = 29 Then
                                vrijednost_XDATA_F28 = acTypVal.Value.ToString
                            End If
                            ' Item 30 is the last one kept; once brojac reaches 31 no branch
                            ' matches, and further values are read but ignored.
                            If brojac = 30 Then
                                vrijednost_XDATA_F29 = acTypVal.Value.ToString
                            End If
                            ' The counter advances for every item, the application name at 0
                            ' included, which keeps the mapping from position to field fixed.
                            brojac = brojac + 1
                        End While

                        'TU treba provjeriti koji decimalni znak treba koristiti ovisno regionalnim postavkama windowsa
                        Dim wert As Double = 0.6
                        'Provjera da vidimo kakav je decimalni znak (i.e 3,263 or 3.265)
                        If Mid(wert.ToString, 2, 1) = "." Then
                            ' wert.ToString follows the current culture, so its second character
                            ' is the decimal separator: "0.6" or "0,6". F1 to F29 are rewritten to
                            ' that separator so that CDbl and the stored strings agree with the
                            ' culture. F0 is left as read, so the owner code comparison is
                            ' unaffected. Every comma and period is replaced, including those
                            ' inside text fields.
                            vrijednost_XDATA_F1 = vrijednost_XDATA_F1.Replace(",", ".")
                            ' Under a period culture, an F2 stored as "1,25" becomes "1.25", and
                            ' one stored as "1.25" is left unchanged.
                            vrijednost_XDATA_F2 = vrijednost_XDATA_F2.Replace(",", ".")
                            vrijednost_XDATA_F3 = vrijednost_XDATA_F3.Replace(",", ".")
                            vrijednost_XDATA_F4 = vrijednost_XDATA_F4.Replace(",", ".")
                            vrijednost_XDATA_F5 = vrijednost_XDATA_F5.Replace(",", ".")
                            vrijednost_XDATA_F6 = vrijednost_XDATA_F6.Replace(",", ".")
                            vrijednost_XDATA_F7 = vrijednost_XDATA_F7.Replace(",", ".")
                            vrijednost_XDATA_F8 = vrijednost_XDATA_F8.Replace(",", ".")
                            vrijednost_XDATA_F9 = vrijednost_XDATA_F9.Replace(",", ".")
                            vrijednost_XDATA_F10 = vrijednost_XDATA_F10.Replace(",", ".")
                            vrijednost_XDATA_F11 = vrijednost_XDATA_F11.Replace(",", ".")
                            vrijednost_XDATA_F12 = vrijednost_XDATA_F12.Replace(",", ".")
                            vrijednost_XDATA_F13 = vrijednost_XDATA_F13.Replace(",", ".")
                            vrijednost_XDATA_F14 = vrijednost_XDATA_F14.Replace(",", ".")
                            vrijednost_XDATA_F15 = vrijednost_XDATA_F15.Replace(",", ".")
                            vrijednost_XDATA_F16 = vrijednost_XDATA_F16.Replace(",", ".")
                            vrijednost_XDATA_F17 = vrijednost_XDATA_F17.Replace(",", ".")
                            vrijednost_XDATA_F18 = vrijednost_XDATA_F18.Replace(",", ".")
                            vrijednost_XDATA_F19 = vrijednost_XDATA_F19.Replace(",", ".")
                            vrijednost_XDATA_F20 = vrijednost_XDATA_F20.Replace(",", ".")
                            vrijednost_XDATA_F21 = vrijednost_XDATA_F21.Replace(",", ".")
                            vrijednost_XDATA_F22 = vrijednost_XDATA_F22.Replace(",", ".")
                            vrijednost_XDATA_F23 = vrijednost_XDATA_F23.Replace(",", ".")
                            vrijednost_XDATA_F24 = vrijednost_XDATA_F24.Replace(",", ".")
                            vrijednost_XDATA_F25 = vrijednost_XDATA_F25.Replace(",", ".")
                            vrijednost_XDATA_F26 = vrijednost_XDATA_F26.Replace(",", ".")
                            vrijednost_XDATA_F27 = vrijednost_XDATA_F27.Replace(",", ".")
                            vrijednost_XDATA_F28 = vrijednost_XDATA_F28.Replace(",", ".")
                            vrijednost_XDATA_F29 = vrijednost_XDATA_F29.Replace(",", ".")
                        End If
                        ' This mirrors the pass above for comma cultures, so "0.90" becomes
                        ' "0,90". Under a culture whose separator is neither character, both
                        ' passes are skipped and values stay as stored.
                        If Mid(wert.ToString, 2, 1) = "," Then
                            ' Under a comma culture, an F7 stored as "0.5" becomes "0,5", and a
                            ' text such as "A.B" becomes "A,B" as well.
                            vrijednost_XDATA_F1 = vrijednost_XDATA_F1.Replace(".", ",")
                            vrijednost_XDATA_F2 = vrijednost_XDATA_F2.Replace(".", ",")
                            vrijednost_XDATA_F3 = vrijednost_XDATA_F3.Replace(".", ",")
                            vrijednost_XDATA_F4 = vrijednost_XDATA_F4.Replace(".", ",")
                            vrijednost_XDATA_F5 = vrijednost_XDATA_F5.Replace(".", ",")
                            vrijednost_XDATA_F6 = vrijednost_XDATA_F6.Replace(".", ",")
                            vrijednost_XDATA_F7 = vrijednost_XDATA_F7.Replace(".", ",")
                            vrijednost_XDATA_F8 = vrijednost_XDATA_F8.Replace(".", ",")
                            vrijednost_XDATA_F9 = vrijednost_XDATA_F9.Replace(".", ",")
                            vrijednost_XDATA_F10 = vrijednost_XDATA_F10.Replace(".", ",")
                            vrijednost_XDATA_F11 = vrijednost_XDATA_F11.Replace(".", ",")
                            vrijednost_XDATA_F12 = vrijednost_XDATA_F12.Replace(".", ",")
                            vrijednost_XDATA_F13 = vrijednost_XDATA_F13.Replace(".", ",")
                            vrijednost_XDATA_F14 = vrijednost_XDATA_F14.Replace(".", ",")
                            vrijednost_XDATA_F15 = vrijednost_XDATA_F15.Replace(".", ",")
                            vrijednost_XDATA_F16 = vrijednost_XDATA_F16.Replace(".", ",")
                            vrijednost_XDATA_F17 = vrijednost_XDATA_F17.Replace(".", ",")
                            vrijednost_XDATA_F18 = vrijednost_XDATA_F18.Replace(".", ",")
                            vrijednost_XDATA_F19 = vrijednost_XDATA_F19.Replace(".", ",")
                            vrijednost_XDATA_F20 = vrijednost_XDATA_F20.Replace(".", ",")
                            vrijednost_XDATA_F21 = vrijednost_XDATA_F21.Replace(".", ",")
                            vrijednost_XDATA_F22 = vrijednost_XDATA_F22.Replace(".", ",")
                            vrijednost_XDATA_F23 = vrijednost_XDATA_F23.Replace(".", ",")
                            vrijednost_XDATA_F24 = vrijednost_XDATA_F24.Replace(".", ",")
                            vrijednost_XDATA_F25 = vrijednost_XDATA_F25.Replace(".", ",")
                            vrijednost_XDATA_F26 = vrijednost_XDATA_F26.Replace(".", ",")
                            vrijednost_XDATA_F27 = vrijednost_XDATA_F27.Replace(".", ",")
                            vrijednost_XDATA_F28 = vrijednost_XDATA_F28.Replace(".", ",")
                            vrijednost_XDATA_F29 = vrijednost_XDATA_F29.Replace(".", ",")
                        End If

                        'ZANIMA NAS NAZIV OKNA 
                        If vrijednost_XDATA_F1 = "REVIZIJSKO OKNO" And oib_ob = vrijednost_XDATA_F0 Then
                            ' Each matching block overwrites the name, so with several blocks of
                            ' the same owner code the last one enumerated wins. F4 is buffer item
                            ' 5, read after the separator pass.
                            GLOBAL_NAZIV_OKNA = vrijednost_XDATA_F4
                        End If
                    End If
                Next
            End If
            ' This point is reached only when no selected block lacked ElneVo data and nothing
            ' threw; the commit closes a transaction that changed nothing.
            tr.Commit()
            tr.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Reads every LINE on layer lejer that carries ElneVo data. For lines typed "CIJEV" with owner
    ''' code oib_ob it sets the pipe globals: planar length, DN, material, slope, wall thickness,
    ''' the ID/OD flag and the calculation data.
    ''' </summary>
    Public Sub ocitaj_podatke_CIJEV(ByVal oib_ob As String, lejer As String)


        ' As in the manhole read, everything runs against the drawing that is active when the
        ' method is called.
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' db serves only to start the transaction; the selection goes through the editor.
        Dim db As Database = doc.Database

        ' The transaction only opens lines for reading and nothing is written through it, so the
        ' final commit leaves the drawing unchanged.
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim acObjIdColl As New ObjectIdCollection
            ' The three entries are combined with AND: the line must have ElneVo xdata, be of type
            ' LINE and lie on layer lejer.
            Dim acTypValAr(0 To 2) As TypedValue

            ' Having an ElneVo group is enough to be selected; whether the line is a pipe is
            ' decided later by F1.
            acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 0)
            ' Only LINE entities are matched, so a pipe drawn as a polyline or an arc is not
            ' selected at all.
            acTypValAr.SetValue(New TypedValue(DxfCode.Start, "LINE"), 1)
            ' Unlike the manhole read, lines are also restricted to layer lejer. A pipe on another
            ' layer is not found even when its owner code matches.
            acTypValAr.SetValue(New TypedValue(DxfCode.LayerName, lejer), 2)


            ' String values in a selection filter are matched as wildcard patterns, so characters
            ' such as "*" in lejer are treated as a pattern and not taken literally.
            Dim acSelFtr As SelectionFilter = New SelectionFilter(acTypValAr)
            Dim acEd As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ' SelectAll picks matching lines anywhere in the drawing without prompting the user.
            Dim Res As PromptSelectionResult = acEd.SelectAll(acSelFtr)

            ' When nothing matches the filter the status is not OK, and the pipe globals and list
            ' stay as they were.
            If Res.Status = PromptStatus.OK Then
                Dim SS As SelectionSet
                SS = Res.Value
                ' The order of these ids is the order lines are visited in, and it decides which
                ' matching line's values remain in the globals.
                acObjIdColl = New ObjectIdCollection(SS.GetObjectIds())

                ' The loop variable is typed Object, so each ObjectId is boxed here and converted
                ' back when it is passed to GetObject.
                For Each acObjId As Object In acObjIdColl
                    ' The thirty fields start at "0" for each line, so values never carry over
                    ' between lines; a line whose buffer ends after item 8 keeps F8 to F29 at "0",
                    ' and its F24 then gets the default list below.
                    Dim vrijednost_XDATA_F0 As String = "0"
                    Dim vrijednost_XDATA_F1 As String = "0"
                    Dim vrijednost_XDATA_F2 As String = "0"
                    Dim vrijednost_XDATA_F3 As String = "0"
                    Dim vrijednost_XDATA_F4 As String = "0"
                    Dim vrijednost_XDATA_F5 As String = "0"
                    Dim vrijednost_XDATA_F6 As String = "0"
                    Dim vrijednost_XDATA_F7 As String = "0"
                    Dim vrijednost_XDATA_F8 As String = "0"
                    Dim vrijednost_XDATA_F9 As String = "0"
                    Dim vrijednost_XDATA_F10 As String = "0"
                    Dim vrijednost_XDATA_F11 As String = "0"
                    Dim vrijednost_XDATA_F12 As String = "0"
                    Dim vrijednost_XDATA_F13 As String = "0"
                    Dim vrijednost_XDATA_F14 As String = "0"
                    Dim vrijednost_XDATA_F15 As String = "0"
                    Dim vrijednost_XDATA_F16 As String = "0"
                    Dim vrijednost_XDATA_F17 As String = "0"
                    Dim vrijednost_XDATA_F18 As String = "0"
                    Dim vrijednost_XDATA_F19 As String = "0"
                    Dim vrijednost_XDATA_F20 As String = "0"
                    Dim vrijednost_XDATA_F21 As String = "0"
                    Dim vrijednost_XDATA_F22 As String = "0"
                    Dim vrijednost_XDATA_F23 As String = "0"
                    Dim vrijednost_XDATA_F24 As String = "0"
                    Dim vrijednost_XDATA_F25 As String = "0"
                    Dim vrijednost_XDATA_F26 As String = "0"
                    Dim vrijednost_XDATA_F27 As String = "0"
                    Dim vrijednost_XDATA_F28 As String = "0"
                    Dim vrijednost_XDATA_F29 As String = "0"

                    ' The line is opened ForRead, so StartPoint and EndPoint can be read but the
                    ' line cannot be changed through this reference.
                    Dim acEnt As Entity = tr.GetObject(acObjId, OpenMode.ForRead)

                    ' The filter already restricts the selection to LINE, so this test only guards
                    ' the conversion below.
                    If (TypeOf (acEnt) Is ZwSoft.ZwCAD.DatabaseServices.Line) Then
                        ' The narrowing from Entity to Line succeeds because of the type test just
                        ' above, and it gives access to the end points used for the length.
                        Dim acLin As ZwSoft.ZwCAD.DatabaseServices.Line = acEnt
                        Dim brojac As Integer = 0
                        ' The buffer holds only the ElneVo group, with the application name first,
                        ' which is why the counter discards item 0.
                        Dim Buffer As ResultBuffer = acEnt.GetXDataForApplication("ElneVo") 'dohvaća svu listu
                        ' A line without ElneVo data ends the whole scan here without commit.
                        ' Later lines are not read, and the globals keep whatever earlier lines
                        ' set.
                        If Buffer Is Nothing Then
                            tr.Dispose()
                            Exit Sub
                        End If

                        ' Item 0 of the returned buffer is the application name, so buffer item
                        ' n+1 lands in F<n>. F0 is item 1, F24 is item 25 and F29 is item 30.
                        ' Items past 30 are dropped, and missing ones stay "0".
                        Dim Iterator As ResultBufferEnumerator = Buffer.GetEnumerator
                        ' Each item's field is fixed by its position alone; its type code is not
                        ' checked.
                        While Iterator.MoveNext
                            Dim acTypVal As TypedValue = Iterator.Current
                            'OIB vlasnika cijevi, 1 index
                            If brojac = 1 Then
                                ' F0, item 1, is the owner code matched against oib_ob; it is left
                                ' out of the separator passes, so the comparison sees it as
                                ' stored.
                                vrijednost_XDATA_F0 = acTypVal.Value.ToString
                            End If
                            If brojac = 2 Then
                                ' F1, item 2, must read exactly "CIJEV" for the line to count as a
                                ' pipe.
                                vrijednost_XDATA_F1 = acTypVal.Value.ToString
                            End If
                            If brojac = 3 Then
                                vrijednost_XDATA_F2 = acTypVal.Value.ToString
                            End If
                            If brojac = 4 Then
                                ' F3, item 4, becomes GLOBAL_MATERIJAL_CIJEVI_C.
                                vrijednost_XDATA_F3 = acTypVal.Value.ToString
                            End If
                            If brojac = 5 Then
                                ' F4, item 5, is the DN text; it is copied as it is for ID pipes
                                ' and reduced by twice the wall for OD pipes.
                                vrijednost_XDATA_F4 = acTypVal.Value.ToString
                            End If
                            If brojac = 6 Then
                                vrijednost_XDATA_F5 = acTypVal.Value.ToString
                            End If
                            If brojac = 7 Then
                                vrijednost_XDATA_F6 = acTypVal.Value.ToString
                            End If
                            If brojac = 8 Then
                                ' F7, item 8, becomes GLOBAL_PAD_CIJEVI with the culture's
                                ' separator already applied, so "1.5" reads "1,5" under a comma
                                ' culture.
                                vrijednost_XDATA_F7 = acTypVal.Value.ToString
                            End If
                            If brojac = 9 Then
                                vrijednost_XDATA_F8 = acTypVal.Value.ToString
                            End If
                            If brojac = 10 Then
                                vrijednost_XDATA_F9 = acTypVal.Value.ToString
                            End If
                            If brojac = 11 Then
                                vrijednost_XDATA_F10 = acTypVal.Value.ToString
                            End If
                            If brojac = 12 Then
                                vrijednost_XDATA_F11 = acTypVal.Value.ToString
                            End If
                            If brojac = 13 Then
                                vrijednost_XDATA_F12 = acTypVal.Value.ToString
                            End If
                            If brojac = 14 Then
                                vrijednost_XDATA_F13 = acTypVal.Value.ToString
                            End If
                            If brojac = 15 Then
                                vrijednost_XDATA_F14 = acTypVal.Value.ToString
                            End If
                            If brojac = 16 Then
                                vrijednost_XDATA_F15 = acTypVal.Value.ToString
                            End If
                            If brojac = 17 Then
                                vrijednost_XDATA_F16 = acTypVal.Value.ToString
                            End If
                            If brojac = 18 Then
                                vrijednost_XDATA_F17 = acTypVal.Value.ToString
                            End If
                            If brojac = 19 Then
                                vrijednost_XDATA_F18 = acTypVal.Value.ToString
                            End If
                            If brojac = 20 Then
                                vrijednost_XDATA_F19 = acTypVal.Value.ToString
                            End If
                            If brojac = 21 Then
                                vrijednost_XDATA_F20 = acTypVal.Value.ToString
                            End If
                            If brojac = 22 Then
                                vrijednost_XDATA_F21 = acTypVal.Value.ToString
                            End If
                            If brojac = 23 Then
                                vrijednost_XDATA_F22 = acTypVal.Value.ToString
                            End If
                            If brojac = 24 Then
                                vrijednost_XDATA_F23 = acTypVal.Value.ToString
                            End If
                            If brojac = 25 Then
                                ' F24, item 25, is the list stored in GLOBAL_PODACI_PRORACUNA; the
                                ' separator passes below also swap the periods and commas inside a
                                ' stored list.
                                vrijednost_XDATA_F24 = acTypVal.Value.ToString
                            End If
                            If brojac = 26 Then
                                vrijednost_XDATA_F25 = acTypVal.Value.ToString
                            End If
                            If brojac = 27 Then
                                vrijednost_XDATA_F26 = acTypVal.Value.ToString
                            End If
                            If brojac = 28 Then
                                vrijednost_XDATA_F27 = acTypVal.Value.ToString
                            End If
                            ' F28, item 29, is the wall thickness that is subtracted twice for OD
                            ' pipes.
                            If brojac = 29 Then
                                vrijednost_XDATA_F28 = acTypVal.Value.ToString
                            End If
                            If brojac = 30 Then
                                ' F29, item 30, is the flag that chooses between the ID and OD
                                ' ways of deriving DN.
                                vrijednost_XDATA_F29 = acTypVal.Value.ToString
                            End If

                            ' The counter advances for every item, the name at 0 included, which
                            ' keeps this mapping stable.
                            brojac = brojac + 1
                        End While

                        'TU treba provjeriti koji decimalni znak treba koristiti ovisno regionalnim postavkama windowsa
                        Dim wert As Double = 0.6
                        'Provjera da vidimo kakav je decimalni znak (i.e 3,263 or 3.265)
                        If Mid(wert.ToString, 2, 1) = "." Then
                            ' wert.ToString follows the current culture, so its second character
                            ' is the decimal separator. F1 to F29 are converted to it, and F0 is
                            ' left as read for the owner code comparison.
                            vrijednost_XDATA_F1 = vrijednost_XDATA_F1.Replace(",", ".")
                            ' Under a period culture, an F4 stored as "12,5" becomes "12.5".
                            vrijednost_XDATA_F2 = vrijednost_XDATA_F2.Replace(",", ".")
                            vrijednost_XDATA_F3 = vrijednost_XDATA_F3.Replace(",", ".")
                            vrijednost_XDATA_F4 = vrijednost_XDATA_F4.Replace(",", ".")
                            vrijednost_XDATA_F5 = vrijednost_XDATA_F5.Replace(",", ".")
                            vrijednost_XDATA_F6 = vrijednost_XDATA_F6.Replace(",", ".")
                            vrijednost_XDATA_F7 = vrijednost_XDATA_F7.Replace(",", ".")
                            vrijednost_XDATA_F8 = vrijednost_XDATA_F8.Replace(",", ".")
                            vrijednost_XDATA_F9 = vrijednost_XDATA_F9.Replace(",", ".")
                            vrijednost_XDATA_F10 = vrijednost_XDATA_F10.Replace(",", ".")
                            vrijednost_XDATA_F11 = vrijednost_XDATA_F11.Replace(",", ".")
                            vrijednost_XDATA_F12 = vrijednost_XDATA_F12.Replace(",", ".")
                            vrijednost_XDATA_F13 = vrijednost_XDATA_F13.Replace(",", ".")
                            vrijednost_XDATA_F14 = vrijednost_XDATA_F14.Replace(",", ".")
                            vrijednost_XDATA_F15 = vrijednost_XDATA_F15.Replace(",", ".")
                            vrijednost_XDATA_F16 = vrijednost_XDATA_F16.Replace(",", ".")
                            vrijednost_XDATA_F17 = vrijednost_XDATA_F17.Replace(",", ".")
                            vrijednost_XDATA_F18 = vrijednost_XDATA_F18.Replace(",", ".")
                            vrijednost_XDATA_F19 = vrijednost_XDATA_F19.Replace(",", ".")
                            vrijednost_XDATA_F20 = vrijednost_XDATA_F20.Replace(",", ".")
                            vrijednost_XDATA_F21 = vrijednost_XDATA_F21.Replace(",", ".")
                            vrijednost_XDATA_F22 = vrijednost_XDATA_F22.Replace(",", ".")
                            vrijednost_XDATA_F23 = vrijednost_XDATA_F23.Replace(",", ".")
                            vrijednost_XDATA_F24 = vrijednost_XDATA_F24.Replace(",", ".")
                            vrijednost_XDATA_F25 = vrijednost_XDATA_F25.Replace(",", ".")
                            vrijednost_XDATA_F26 = vrijednost_XDATA_F26.Replace(",", ".")
                            vrijednost_XDATA_F27 = vrijednost_XDATA_F27.Replace(",", ".")
                            vrijednost_XDATA_F28 = vrijednost_XDATA_F28.Replace(",", ".")
                            vrijednost_XDATA_F29 = vrijednost_XDATA_F29.Replace(",", ".")
                        End If
                        If Mid(wert.ToString, 2, 1) = "," Then
                            ' Under a comma culture, "12.5" becomes "12,5", which CDbl under that
                            ' culture can parse further down.
                            vrijednost_XDATA_F1 = vrijednost_XDATA_F1.Replace(".", ",")
                            vrijednost_XDATA_F2 = vrijednost_XDATA_F2.Replace(".", ",")
                            vrijednost_XDATA_F3 = vrijednost_XDATA_F3.Replace(".", ",")
                            vrijednost_XDATA_F4 = vrijednost_XDATA_F4.Replace(".", ",")
                            vrijednost_XDATA_F5 = vrijednost_XDATA_F5.Replace(".", ",")
                            vrijednost_XDATA_F6 = vrijednost_XDATA_F6.Replace(".", ",")
                            vrijednost_XDATA_F7 = vrijednost_XDATA_F7.Replace(".", ",")
                            vrijednost_XDATA_F8 = vrijednost_XDATA_F8.Replace(".", ",")
                            vrijednost_XDATA_F9 = vrijednost_XDATA_F9.Replace(".", ",")
                            vrijednost_XDATA_F10 = vrijednost_XDATA_F10.Replace(".", ",")
                            vrijednost_XDATA_F11 = vrijednost_XDATA_F11.Replace(".", ",")
                            vrijednost_XDATA_F12 = vrijednost_XDATA_F12.Replace(".", ",")
                            vrijednost_XDATA_F13 = vrijednost_XDATA_F13.Replace(".", ",")
                            vrijednost_XDATA_F14 = vrijednost_XDATA_F14.Replace(".", ",")
                            vrijednost_XDATA_F15 = vrijednost_XDATA_F15.Replace(".", ",")
                            vrijednost_XDATA_F16 = vrijednost_XDATA_F16.Replace(".", ",")
                            vrijednost_XDATA_F17 = vrijednost_XDATA_F17.Replace(".", ",")
                            vrijednost_XDATA_F18 = vrijednost_XDATA_F18.Replace(".", ",")
                            vrijednost_XDATA_F19 = vrijednost_XDATA_F19.Replace(".", ",")
                            vrijednost_XDATA_F20 = vrijednost_XDATA_F20.Replace(".", ",")
                            vrijednost_XDATA_F21 = vrijednost_XDATA_F21.Replace(".", ",")
                            vrijednost_XDATA_F22 = vrijednost_XDATA_F22.Replace(".", ",")
                            vrijednost_XDATA_F23 = vrijednost_XDATA_F23.Replace(".", ",")
                            vrijednost_XDATA_F24 = vrijednost_XDATA_F24.Replace(".", ",")
                            vrijednost_XDATA_F25 = vrijednost_XDATA_F25.Replace(".", ",")
                            vrijednost_XDATA_F26 = vrijednost_XDATA_F26.Replace(".", ",")
                            vrijednost_XDATA_F27 = vrijednost_XDATA_F27.Replace(".", ",")
                            vrijednost_XDATA_F28 = vrijednost_XDATA_F28.Replace(".", ",")
                            vrijednost_XDATA_F29 = vrijednost_XDATA_F29.Replace(".", ",")
                        End If


                        'NAĐI DULJINU CIJEVI
                        If vrijednost_XDATA_F1 = "CIJEV" And oib_ob = vrijednost_XDATA_F0 Then

                            ' StartPoint and EndPoint are the line's end points; only their X and
                            ' Y take part in the length below.
                            Dim startPoint = acLin.StartPoint
                            Dim endPoint = acLin.EndPoint

                            ' Length is measured in the XY plane only, and the Z of both ends is
                            ' ignored. For example, start (0,0,5) and end (3,4,0) give 5.
                            Dim a As Double = Math.Pow(startPoint.X - endPoint.X, 2.0)
                            ' Worked example: start (0,0) and end (5,12) give a = 25 and b = 144,
                            ' so duzina is 13.
                            Dim b As Double = Math.Pow(startPoint.Y - endPoint.Y, 2.0)
                            ' a and b are squares, so Sqrt never gets a negative argument; a line
                            ' whose ends share X and Y gives 0 and a length of "0".
                            Dim duzina As Double = Math.Sqrt(a + b)

                            ' Math.Round keeps at most two decimals, and ToString drops trailing
                            ' zeros and uses the culture's separator. For example, 12.3456 gives
                            ' "12.35" or "12,35", and 10.004 gives "10".
                            GLOBAL_DULJINA_CIJEVI = Math.Round(duzina, 2).ToString

                            ' F24 must be a ';'-separated list, and one without any ';' is
                            ' replaced by this default. The default is set after the separator
                            ' pass, so its "0.90" and "0.4" keep '.' even under a comma culture.
                            If InStr(1, vrijednost_XDATA_F24, ";") = 0 Then
                                ' The default is an 18-item list; a line whose buffer is too short
                                ' to hold item 25 gets it, because its F24 is still "0" at this
                                ' point.
                                vrijednost_XDATA_F24 = "0;0;0;Asfalt;0.90;0;0;Trava;0.4;0;0;Krov;1;0;0;0;0;0"
                            End If


                            ' One owner code is appended for each matching line, and the list is
                            ' not cleared here, so several matching lines or repeated calls add
                            ' the same code again.
                            OIBOVI_CIJEVI_1.Add(vrijednost_XDATA_F0) 'OIB OBJEKTA
                            ' Each matching line overwrites all of these, so with several lines of
                            ' the same owner code the last one enumerated wins. F28 and F29 come
                            ' from buffer items 29 and 30.
                            GLOBAL_DEB_STJENKE_F2 = vrijednost_XDATA_F28
                            ' Each matching line overwrites these globals; when no line matches,
                            ' they keep the values they had before the call.
                            GLOBAL_MATERIJAL_CIJEVI_C = vrijednost_XDATA_F3
                            ' The match test requires F0 to equal oib_ob, so GLOBAL_OIB_CIJEVI
                            ' ends up as oib_ob whenever at least one line matched.
                            GLOBAL_OIB_CIJEVI = vrijednost_XDATA_F0
                            ' GLOBAL_DN_ID_CIJEVI receives the flag as stored, so it can be "ID",
                            ' "OD", "0" or any other text.
                            GLOBAL_DN_ID_CIJEVI = vrijednost_XDATA_F29
                            ' GLOBAL_PODACI_PRORACUNA holds either the stored list with its
                            ' separators swapped or the default list, which keeps its periods.
                            GLOBAL_PODACI_PRORACUNA = vrijednost_XDATA_F24
                            ' F7 is passed on as text with no numeric check, so GLOBAL_PAD_CIJEVI
                            ' is "0" when the buffer lacks item 8.
                            GLOBAL_PAD_CIJEVI = vrijednost_XDATA_F7

                            ' OID_OD ends up as the wall text when F29 is one of the two flags and
                            ' "0" otherwise, while OID_DO picks the DN formula below.
                            Dim OID_OD As String = "0"
                            Dim OID_DO As String = "ID"
                            ' This sets OID_DO to the value it already holds, so for "ID" the
                            ' result is the same as the starting value.
                            If vrijednost_XDATA_F29 = "ID" Then
                                OID_DO = "ID"
                            End If
                            ' Only an F29 that is exactly "OD" switches the DN calculation to the
                            ' one that subtracts the wall.
                            If vrijednost_XDATA_F29 = "OD" Then
                                OID_DO = "OD"
                            End If
                            ' For example, F29 "OD" with F28 "8" gives OID_OD "8", and F29 "ID"
                            ' with F28 "8" gives "8" too.
                            If vrijednost_XDATA_F29 = "ID" Or vrijednost_XDATA_F29 = "OD" Then
                                OID_OD = vrijednost_XDATA_F28
                            Else
                                ' Any other F29, including "0" when the buffer has fewer than 31
                                ' items, sets OID_OD to "0".
                                OID_OD = "0"
                            End If

                            ' OID_DO starts as "ID", so any F29 other than "OD", including "0" or
                            ' empty, takes this branch and passes F4 through unchanged.
                            If OID_DO = "ID" Then
                                ' In the ID case DN is the stored F4 text after the separator
                                ' pass, with no parsing, so a non-numeric value passes through as
                                ' it is.
                                GLOBAL_DN = vrijednost_XDATA_F4
                            End If
                            ' Under a comma culture, F4 "160" and F28 "9.5", which the pass above
                            ' turned into "9,5", give 160 - 19 = 141, stored as "141".
                            If OID_DO = "OD" Then
                                ' In the OD case F28, the wall, is subtracted twice from F4. For
                                ' example, F4 "250" and F28 "10" give "230". CDbl parses with the
                                ' current culture, which the separator pass matched. An empty or
                                ' non-numeric F4 or F28 throws InvalidCastException, leaving the
                                ' transaction uncommitted and later lines unread.
                                GLOBAL_DN = (CDbl(vrijednost_XDATA_F4) - 2 * CDbl(vrijednost_XDATA_F28)).ToString
                            End If
                        End If
                    End If
                Next
            End If
            ' This point is reached only when every selected line had ElneVo data and no
            ' conversion threw; the commit closes a transaction that changed nothing.
            tr.Commit()
            tr.Dispose()
        End Using
    End Sub

End Module
