' Collects channel numbers from circles that carry ElneVo_KANAL extended data. For each channel it
' looks up a name, a type and a drenaza value in a per-channel settings circle. When no settings
' circle is found, it creates a hidden one holding the defaults. All of this runs in one
' transaction on the active document's database, and that transaction is committed at the end so
' the new settings circles and registered application names stay in the drawing. Results go into
' parallel module lists: number, name and type line up entry for entry, and a second pair links
' channel names to the values SAZNAJ_IME_RO_A returns. A tag value containing semicolons is
' treated as several channel numbers, and each one is handled exactly like a single number.
Imports System
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Windows

Partial Module Module1_h


#Region " Forme "

    ''' <summary>
    ''' Rebuilds the shared lists from every circle tagged with ElneVo_KANAL xdata. For each channel
    ''' number it reads the stored settings. If none exist, it writes a hidden settings circle
    ''' holding the defaults.
    ''' </summary>
    Public Sub ispuni_LISTE_kanalima()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' All six lists are emptied first so repeated calls do not pile up entries;
        ' LISTA_TOCAKA_OKNA is only cleared here and is not filled by this method.
        LISTA_BROJEVA.Clear()
        LISTA_IMENA.Clear()
        LISTA_TIPA.Clear()
        LISTA_IMENA_OKNA_IMENA.Clear()
        LISTA_IMENA_OKNA.Clear()
        LISTA_TOCAKA_OKNA.Clear()
        ' This one transaction holds every read and every created object, so the work either lands
        ' together at the commit or is discarded together on an early return.
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim selectedIDs As New ObjectIdCollection

            ' Prepare filter
            Dim tvs(1) As TypedValue
            tvs.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
            ' Only circles that carry xdata registered under ElneVo_KANAL pass the filter.
            tvs.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL"), 1)

            Dim selectionFilter As SelectionFilter = New SelectionFilter(tvs)

            'Select the objects in the drawing
            Dim ArmitureEditor As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim result As PromptSelectionResult
            ' SelectAll scans the whole drawing without prompting the user; any status other than
            ' OK, including finding nothing, skips straight to the commit with the lists left
            ' empty.
            result = ArmitureEditor.SelectAll(selectionFilter)

            ' If it returns an error or there's no selection,
            ' there's nothing more to do
            If result.Status = PromptStatus.OK Then
                ' Otherwise get the selection set object
                Dim selSet As SelectionSet = result.Value

                selectedIDs = New ObjectIdCollection(selSet.GetObjectIds())

                For Each selID In selectedIDs

                    Dim selEnt As Entity = tr.GetObject(selID, OpenMode.ForRead)

                    ''============================ test za brojeve kanala

                    Dim ix As Integer = 0
                    Dim ime As String
                    Dim kanal As String
                    Dim pripadnost As String
                    Dim drenaza As String

                    Dim rbCollection As ResultBuffer
                    ' The filter already required this application's xdata, so a missing buffer is
                    ' not expected; if it happens the method returns at once, and disposing the
                    ' uncommitted transaction discards any settings circles and application names
                    ' created earlier in this call.
                    rbCollection = selEnt.GetXDataForApplication("ElneVo_KANAL")
                    If (rbCollection Is Nothing) Then

                        tr.Dispose()

                        Exit Sub
                    End If

                    ' Otherwise collect the X data
                    kanal = ""


                    ' Position 0 of the buffer is the application name itself, so ix = 1 picks the
                    ' first stored value: a buffer of (ElneVo_KANAL, "502") gives kanal = "502",
                    ' and any later values are ignored.
                    For Each tv As TypedValue In rbCollection


                        If ix = 1 Then

                            kanal = tv.Value.ToString()

                        End If

                        ix = ix + 1

                    Next


                    ' InStr returns 0 when no semicolon is present, so "502" takes this branch and
                    ' "502;503" takes the Else branch.
                    If (InStr(1, kanal, ";") = 0) Then

                        'standardni kanal s jenom jednim brojem

                        Dim broj_kanala As String = kanal
                        ' An empty channel value produces no list entries and no settings circle.
                        If (broj_kanala = "") Then
                            Continue For
                        End If
                        ' These defaults stand unless a settings circle overrides them, and they
                        ' are also what gets written when a new settings circle has to be created.
                        ime = "Kanal_" & broj_kanala
                        pripadnost = "Mjesoviti"
                        drenaza = "0"

                        ' Prepare filter
                        Dim selectedIDs_k As New ObjectIdCollection
                        Dim tvs_k(1) As TypedValue
                        tvs_k.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)

                        ' Settings live under a separate application name per channel, for example
                        ' "ElneVo_KANAL_POSTAVKE_502". Each channel can then be found with its own
                        ' filter.
                        tvs_k.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL_POSTAVKE_" & broj_kanala), 1)
                        Dim selectionFilter_k As SelectionFilter = New SelectionFilter(tvs_k)

                        'Select the objects in the drawing
                        Dim kedit As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
                        Dim kresult As PromptSelectionResult
                        kresult = kedit.SelectAll(selectionFilter_k)

                        ' If it returns an error or there's no selection,
                        ' there's nothing more to do
                        If kresult.Status = PromptStatus.OK Then
                            ' Otherwise get the selection set object
                            Dim selSet_k As SelectionSet = kresult.Value

                            selectedIDs_k = New ObjectIdCollection(selSet_k.GetObjectIds())


                            ' If several settings circles exist for one channel, each is read in
                            ' turn and the last one read supplies the final values.
                            For Each selID_k In selectedIDs_k

                                Dim selEnt_k As Entity = tr.GetObject(selID_k, OpenMode.ForRead)


                                Dim k As Integer = 0


                                Dim rbCollection_k As ResultBuffer
                                rbCollection_k = selEnt_k.GetXDataForApplication("ElneVo_KANAL_POSTAVKE_" & broj_kanala)
                                If (rbCollection_k Is Nothing) Then

                                    tr.Dispose()

                                    Exit Sub
                                End If

                                ' Otherwise collect the X data



                                For Each tv As TypedValue In rbCollection_k

                                    ' Settings layout after the application name is position 1
                                    ' name, 2 type, 3 drenaza; a shorter buffer leaves the
                                    ' remaining defaults in place.
                                    If k = 1 Then

                                        ' DODAJ PO KANALIMA i brojevima

                                        ime = tv.Value.ToString()

                                    End If

                                    If k = 2 Then

                                        ' DODAJ PO KANALIMA i brojevima

                                        pripadnost = tv.Value.ToString()

                                    End If

                                    If k = 3 Then

                                        ' DODAJ PO KANALIMA i brojevima

                                        drenaza = tv.Value.ToString()

                                    End If

                                    k = k + 1
                                Next
                            Next


                        Else
                            ' No settings circle matched this channel, so one is created in model
                            ' space, opened for write, to hold the current defaults.
                            Dim acBlkTbl As BlockTable
                            Dim acBlkTblRec As BlockTableRecord

                            acBlkTbl = tr.GetObject(db.BlockTableId,
                                                        OpenMode.ForRead)

                            acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                       OpenMode.ForWrite)

                            Dim acRegAppTbl4 As RegAppTable


                            acRegAppTbl4 = tr.GetObject(db.RegAppTableId,
                                                               OpenMode.ForRead)
                            ' An application name must be registered in the RegApp table before
                            ' xdata under it can be attached, so the table is upgraded to write
                            ' only when the name is new.
                            If acRegAppTbl4.Has("ElneVo_KANAL_POSTAVKE_" & broj_kanala) = False Then
                                acRegAppTbl4.UpgradeOpen()
                                Dim acRegAppTblRec4 As RegAppTableRecord = New _
                                    RegAppTableRecord
                                acRegAppTblRec4.Name = "ElneVo_KANAL_POSTAVKE_" & broj_kanala
                                acRegAppTbl4.Add(acRegAppTblRec4)
                                tr.AddNewlyCreatedDBObject(acRegAppTblRec4, True)
                            End If


                            ' The circle serves only as a data carrier: it is invisible, sits at
                            ' the origin with radius 2, and goes on layer ESS_RO, which must
                            ' already exist in the drawing or assigning Layer fails.
                            Dim acCirc As Circle = New Circle()
                            acCirc.SetDatabaseDefaults(db)
                            acCirc.Center = New Point3d(0, 0, 0)
                            acCirc.Radius = 2

                            acCirc.Visible = False
                            acCirc.Layer = "ESS_RO"
                            acBlkTblRec.AppendEntity(acCirc)
                            tr.AddNewlyCreatedDBObject(acCirc, True)

                            ' Values are written in the order the read loop above expects, so a
                            ' later call finds the name at 1, the type at 2 and drenaza at 3.
                            Dim tvs4(3) As TypedValue
                            tvs4.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL_POSTAVKE_" & broj_kanala), 0)
                            tvs4.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ime), 1)
                            tvs4.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pripadnost), 2)
                            tvs4.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, drenaza), 3)

                            Dim rb4 As New ResultBuffer(tvs4)

                            acCirc.XData = rb4


                        End If

                        Dim test_za_kanal As Integer = 0


                        Using acTrans7 As Transaction = db.TransactionManager.StartTransaction()


                            ' Prepare filter
                            Dim tvs7(1) As TypedValue
                            tvs7.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                            tvs7.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_U" & broj_kanala), 1)
                            Dim selectionFilter7 As SelectionFilter = New SelectionFilter(tvs7)

                            'Select the objects in the drawing
                            Dim result7 As PromptSelectionResult
                            result7 = ArmitureEditor.SelectAll(selectionFilter7)

                            If result7.Status = PromptStatus.OK Then
                                test_za_kanal = 1
                            End If
                            acTrans7.Dispose()
                        End Using


                        ' These three Adds keep the lists index-aligned, so position i in each
                        ' describes the same channel; a number tagged on several circles is added
                        ' once per circle.
                        LISTA_BROJEVA.Add(broj_kanala)
                        LISTA_IMENA.Add(ime)
                        LISTA_TIPA.Add(pripadnost)

                        ' The string from oibovi_postojeceg_kanala is split on semicolons. Only
                        ' parts whose first character is R contribute, and each adds the channel
                        ' name and the SAZNAJ_IME_RO_A result as a matching pair. These two lists
                        ' therefore align with each other but not with LISTA_BROJEVA; Left on an
                        ' empty part returns an empty string, so empty parts are skipped.
                        Dim oibovi() As String = oibovi_postojeceg_kanala(broj_kanala).Split(";")
                        Dim ubx As Integer = UBound(oibovi)


                        For n As Integer = 0 To ubx Step 1

                            If Left(oibovi(n), 1) = "R" Then

                                Dim ime_okna As String = SAZNAJ_IME_RO_A(oibovi(n), broj_kanala)
                                LISTA_IMENA_OKNA_IMENA.Add(ime)
                                LISTA_IMENA_OKNA.Add(ime_okna)

                            End If

                        Next
                    Else
                        'u broj kanala ima više brojeva u itemu npr    "502;503" SPOJENI KANALI
                        Dim broj_kanala() As String
                        Dim ime11 As String
                        Dim pripadnost11 As String
                        Dim drenaza11 As String
                        Dim test_za_kanal11 As Integer = 0

                        ' Splitting on the semicolon gives one number per part, for example
                        ' "502;503" becomes {"502", "503"}; an empty part, as from "502;", is
                        ' processed like any other number.
                        broj_kanala = kanal.Split(";")
                        Dim ub1 As Integer = UBound(broj_kanala)
                        ' Each part goes through the same lookup-or-create steps as the
                        ' single-number branch, and the ...11 variables are reset to defaults at
                        ' the top of each pass so one channel's settings never leak into the next.
                        For j As Integer = 0 To ub1 Step 1
                            ime11 = "Kanal_" & broj_kanala(j)
                            pripadnost11 = "Mjesoviti"
                            drenaza11 = "0"

                            ' Prepare filter
                            Dim selectedIDs11 As New ObjectIdCollection
                            Dim tvs11(1) As TypedValue
                            tvs11.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)

                            tvs11.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL_POSTAVKE_" & broj_kanala(j)), 1)
                            Dim selectionFilter11 As SelectionFilter = New SelectionFilter(tvs11)

                            'Select the objects in the drawing
                            Dim kedit11 As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
                            Dim kresult11 As PromptSelectionResult
                            kresult11 = kedit11.SelectAll(selectionFilter11)

                            ' If it returns an error or there's no selection,
                            ' there's nothing more to do
                            If kresult11.Status = PromptStatus.OK Then

                                Dim selSet11 As SelectionSet = kresult11.Value

                                selectedIDs11 = New ObjectIdCollection(selSet11.GetObjectIds())


                                For Each selID11 In selectedIDs11

                                    Dim selEnt11 As Entity = tr.GetObject(selID11, OpenMode.ForRead)


                                    Dim k11 As Integer = 0


                                    Dim rbCollection11 As ResultBuffer
                                    rbCollection11 = selEnt11.GetXDataForApplication("ElneVo_KANAL_POSTAVKE_" & broj_kanala(j))
                                    ' Same early return as above: leaving here ends the whole
                                    ' rebuild, and anything created so far in this call is
                                    ' discarded with the uncommitted transaction.
                                    If (rbCollection11 Is Nothing) Then

                                        tr.Dispose()

                                        Exit Sub
                                    End If

                                    ' Otherwise collect the X data



                                    For Each tv11 As TypedValue In rbCollection11

                                        ' Same position layout as the single-number branch: 1
                                        ' name, 2 type, 3 drenaza.
                                        If k11 = 1 Then

                                            ' DODAJ PO KANALIMA i brojevima

                                            ime11 = tv11.Value.ToString()

                                        End If

                                        If k11 = 2 Then

                                            ' DODAJ PO KANALIMA i brojevima

                                            pripadnost11 = tv11.Value.ToString()

                                        End If

                                        If k11 = 3 Then

                                            ' DODAJ PO KANALIMA i brojevima

                                            drenaza11 = tv11.Value.ToString()

                                        End If

                                        k11 = k11 + 1
                                    Next
                                Next


                            Else


                                ' As in the single-number branch, a missing settings circle is
                                ' created with the defaults for this part's number.
                                Dim acBlkTbl11 As BlockTable
                                Dim acBlkTblRec11 As BlockTableRecord

                                acBlkTbl11 = tr.GetObject(db.BlockTableId,
                                                        OpenMode.ForRead)

                                acBlkTblRec11 = tr.GetObject(acBlkTbl11(BlockTableRecord.ModelSpace),
                                                       OpenMode.ForWrite)

                                Dim acRegAppTbl11 As RegAppTable


                                acRegAppTbl11 = tr.GetObject(db.RegAppTableId,
                                                               OpenMode.ForRead)
                                If acRegAppTbl11.Has("ElneVo_KANAL_POSTAVKE_" & broj_kanala(j)) = False Then
                                    acRegAppTbl11.UpgradeOpen()
                                    Dim acRegAppTblRec11 As RegAppTableRecord = New _
                                        RegAppTableRecord
                                    acRegAppTblRec11.Name = "ElneVo_KANAL_POSTAVKE_" & broj_kanala(j)
                                    acRegAppTbl11.Add(acRegAppTblRec11)
                                    tr.AddNewlyCreatedDBObject(acRegAppTblRec11, True)
                                End If


                                Dim acCirc11 As Circle = New Circle()
                                acCirc11.SetDatabaseDefaults(db)
                                acCirc11.Center = New Point3d(0, 0, 0)
                                acCirc11.Radius = 2

                                acCirc11.Visible = False
                                acCirc11.Layer = "ESS_RO"
                                acBlkTblRec11.AppendEntity(acCirc11)
                                tr.AddNewlyCreatedDBObject(acCirc11, True)

                                ' The layout written here matches the read loop, so joined
                                ' channels store settings exactly like single ones and a later
                                ' call reads them the same way.
                                Dim tvs4_11(3) As TypedValue
                                tvs4_11.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL_POSTAVKE_" & broj_kanala(j)), 0)
                                tvs4_11.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ime11), 1)
                                tvs4_11.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pripadnost11), 2)
                                tvs4_11.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, drenaza11), 3)

                                Dim rb411 As New ResultBuffer(tvs4_11)

                                acCirc11.XData = rb411


                            End If

                            Using acTrans_x10 As Transaction = db.TransactionManager.StartTransaction()


                                ' Prepare filter
                                Dim tvsx10(1) As TypedValue
                                tvsx10.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                                tvsx10.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_U" & broj_kanala(j)), 1)

                                Dim selectionFilterx10 As SelectionFilter = New SelectionFilter(tvsx10)

                                'Select the objects in the drawing
                                Dim resultx10 As PromptSelectionResult
                                resultx10 = ArmitureEditor.SelectAll(selectionFilterx10)

                                If resultx10.Status = PromptStatus.OK Then
                                    test_za_kanal11 = 1
                                End If

                                acTrans_x10.Dispose()

                            End Using

                            ' Each joined number gets its own aligned entries, so "502;503" adds
                            ' two entries to each of these three lists.
                            LISTA_BROJEVA.Add(broj_kanala(j))
                            LISTA_IMENA.Add(ime11)
                            LISTA_TIPA.Add(pripadnost11)


                            Dim oibovi() As String = oibovi_postojeceg_kanala(broj_kanala(j)).Split(";")
                            Dim ubx As Integer = UBound(oibovi)


                            For n As Integer = 0 To ubx Step 1

                                If Left(oibovi(n), 1) = "R" Then

                                    ' The pair is keyed by this part's own number and name, not by
                                    ' the whole joined tag value.
                                    Dim ime_okna As String = SAZNAJ_IME_RO_A(oibovi(n), broj_kanala(j))
                                    LISTA_IMENA_OKNA_IMENA.Add(ime11)
                                    LISTA_IMENA_OKNA.Add(ime_okna)

                                End If

                            Next

                        Next

                    End If

                Next
            End If

            ' Committing makes the new settings circles and registered application names part of
            ' the drawing; the Using block disposes the transaction again afterwards.
            tr.Commit()
            tr.Dispose()

        End Using

    End Sub


#End Region

End Module
