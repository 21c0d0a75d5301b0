' Fills the form frm_H for the active drawing by reading channel links stored as extended data on
' circles. It builds the same channel hierarchy in TreeView1 and TreeView2, then loads the first
' root channel's number, name, type, ListView1 pairs and stored values into the other controls.
' Each ID found under the ElneVo_KANAL application leads to a second selection under ElneVo_KANAL
' plus that ID, whose R/C list gives the ID the channel hangs under. Channels that resolve to
' themselves become top-level nodes, and the rest are attached level by level until a pass
' attaches nothing. The module-level lists it reads (LISTA_BROJEVA, LISTA_IMENA, LISTA_TIPA and
' the LISTA_IMENA_OKNA lists) must line up by index, because each lookup finds a position in one
' list and reads the others at that same position.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.EditorInput
Imports System.Runtime.InteropServices
Imports ZwSoft.ZwCAD
Imports Microsoft
Imports System.Drawing
Imports System.Reflection


Partial Module Module1_h

    ''' <summary>
    ''' Needs an active document and frm_H loaded. Its results are the two trees, the text boxes,
    ''' ListView1, ZOOM1/ZOOM2 and the value controls.
    ''' </summary>
    Public Sub puni_formu1()

        ' From here on a runtime error continues with the next statement instead of leaving the
        ' method, so a failed conversion or control update leaves that value as it was and the
        ' fill goes on.
        On Error Resume Next

        ' Both trees are emptied first because every later step only appends nodes, so running the
        ' fill twice would otherwise duplicate the hierarchy.
        frm_H.TreeView1.Nodes.Clear()
        frm_H.TreeView2.Nodes.Clear()

        ispuni_LISTE_kanalima()
        ' Clears any error left by ispuni_LISTE_kanalima so it does not stay in Err during the
        ' rest of the fill.
        Err.Number = 0

        ' TREEVIEW_2 holds the names of pending child channels, aligned with LISTA_ID_KANALA2.
        ' TREEVIEW_1 holds the names of children already placed in the trees, which are also those
        ' nodes' Name keys used by Find.
        Dim lista_ime_kanala_za_formu1_TREEVIEW_1 As New List(Of String)
        Dim lista_ime_kanala_za_formu1_TREEVIEW_2 As New List(Of String)
        ' POMOCNA holds root channel names in the order their top-level nodes were added. POMOCNA2
        ' holds the IDs of children already placed, aligned with TREEVIEW_1 and LISTA_KOTROL.
        Dim LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA As New List(Of String)
        Dim LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA2 As New List(Of String)
        ' Parent ID of each placed child, appended at the same index as POMOCNA2 and TREEVIEW_1.
        Dim LISTA_KOTROL_cilindar_KANALA_za_formu1 As New List(Of String)
        ' LISTA_ID_KANALA holds root IDs. LISTA_ID_KANALA2 and LISTA_ID_KANALA_BROJEVA2 hold each
        ' pending child's ID and the ID it hangs under, and they are removed together with
        ' TREEVIEW_2 by index.
        Dim LISTA_ID_KANALA As New List(Of String)
        Dim LISTA_ID_KANALA2 As New List(Of String)
        Dim LISTA_ID_KANALA_BROJEVA2 As New List(Of String)


        Dim acDoc As Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Every entity in this transaction is opened for read, so the early exits that dispose it
        ' without Commit lose no changes.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkDefId As ObjectIdCollection = New ObjectIdCollection()

            Dim acFilterTypes(1) As TypedValue

            ' Selects every circle in the drawing that has extended data under ElneVo_KANAL; each
            ' one gives one or more channel IDs.
            acFilterTypes.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
            acFilterTypes.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL"), 1)

            Dim acSelFilter As SelectionFilter = New SelectionFilter(acFilterTypes)

            Dim acDocEd As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim acSSPrompt As PromptSelectionResult
            ' SelectAll applies the filter without prompting. When nothing matches, the status is
            ' not OK, no nodes are built and the method still goes on to the form fields below.
            acSSPrompt = acDocEd.SelectAll((acSelFilter))

            If acSSPrompt.Status = PromptStatus.OK Then


                Dim acSSet As SelectionSet = acSSPrompt.Value
                acBlkDefId = New ObjectIdCollection(acSSet.GetObjectIds)
                For Each acObjId In acBlkDefId

                    Dim acMLine As Entity = acTrans.GetObject(acObjId, OpenMode.ForRead)
                    Dim IDK As Double = 0
                    Dim acResBuf As ResultBuffer

                    acResBuf = acMLine.GetXDataForApplication("ElneVo_KANAL")
                    ' A circle without the expected xdata ends the whole fill at once, keeping
                    ' whatever nodes were already added.
                    If acResBuf Is Nothing Then
                        acTrans.Dispose()
                        Exit Sub
                    Else

                        Dim acRes As TypedValue
                        Dim ID_kanala As String = ""
                        For Each acRes In acResBuf
                            ' The returned buffer starts with the application-name entry, so
                            ' position 1 is the first stored value. For example, a buffer holding
                            ' the name and then "12;15" gives ID_kanala "12;15".
                            If IDK = 1 Then
                                ID_kanala = acRes.Value.ToString
                            End If

                            IDK += 1
                        Next
                        ' A value without ";" is one channel ID, and an empty one skips the
                        ' circle. A ";"-separated value lists several IDs, which the Else branch
                        ' handles one by one.
                        If InStr(1, ID_kanala, ";") = 0 Then

                            If ID_kanala <> "" Then


                                Dim acBlkDefId2 As ObjectIdCollection = New ObjectIdCollection()
                                Dim acFilterTypes2(1) As TypedValue
                                acFilterTypes2.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                                ' The link data for one channel sits under the application name
                                ' ElneVo_KANAL followed by its ID; for example, ID 12 is looked up
                                ' under ElneVo_KANAL12.
                                acFilterTypes2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL" & ID_kanala), 1)
                                Dim acSelFilter2 As SelectionFilter = New SelectionFilter(acFilterTypes2)
                                Dim acDocEd2 As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                                Dim acSSPrompt2 As PromptSelectionResult
                                acSSPrompt2 = acDocEd2.SelectAll((acSelFilter2))
                                If acSSPrompt2.Status = PromptStatus.OK Then
                                    Dim acSSet2 As SelectionSet = acSSPrompt2.Value
                                    acBlkDefId2 = New ObjectIdCollection(acSSet2.GetObjectIds)
                                    For Each acObjId2 In acBlkDefId2
                                        Dim acMLine5 As Entity = acTrans.GetObject(acObjId2, OpenMode.ForRead)
                                        Dim IDK5 As Double = 0
                                        Dim acResBuf5 As ResultBuffer

                                        acResBuf5 = acMLine5.GetXDataForApplication("ElneVo_KANAL" & ID_kanala)
                                        If acResBuf5 Is Nothing Then
                                            acTrans.Dispose()
                                            Exit Sub
                                        Else
                                            Dim acRes5 As TypedValue
                                            Dim ID_kanala5 As String = ""
                                            Dim BROJAC_LAYERA As Double = 0
                                            For Each acRes5 In acResBuf5
                                                ' The same position-1 read as above; here the value
                                                ' is the ";"-separated R/C list.
                                                If BROJAC_LAYERA = 1 Then
                                                    ID_kanala5 = acRes5.Value.ToString

                                                End If
                                                BROJAC_LAYERA += 1
                                            Next
                                            ' The list must contain ";", so even "R1" alone is
                                            ' rejected here with warning 477, taken from
                                            ' Lista_Prijevod_Hidraulika and followed by the
                                            ' channel ID, and the fill stops.
                                            If InStr(1, ID_kanala5, ";") = 0 Then
                                                MsgBox(Lista_Prijevod_Hidraulika.Item(477) & ID_kanala, MsgBoxStyle.OkOnly, "ElneVo - Upozorenje")
                                                acTrans.Dispose()
                                                Exit Sub
                                            End If


                                            Dim split_stringa() As String
                                            split_stringa = ID_kanala5.Split(";")

                                            ' The ";"-separated entries must alternate, with "R…"
                                            ' at even positions and "C…" at odd positions. For
                                            ' example, "R1;C2;R3" passes, while "C1;R2" or "R1;R2"
                                            ' stops the whole fill with warning 477. Positions 0
                                            ' and 1 are checked directly and keep parnost at 2,
                                            ' so only the index tests apply to them.
                                            For varijabla_1 = 0 To UBound(split_stringa)
                                                Dim parnost As Double = 2
                                                If Not (varijabla_1 < 2) Then
                                                    parnost = varijabla_1 Mod 2
                                                End If
                                                If varijabla_1 = 0 Or parnost = 0 Then
                                                    If (Microsoft.VisualBasic.Left(split_stringa(varijabla_1), 1) <> "R") Then
                                                        MsgBox(Lista_Prijevod_Hidraulika.Item(477) & ID_kanala, MsgBoxStyle.OkOnly, "ElneVo - Upozorenje")
                                                        acTrans.Dispose()
                                                        Exit Sub
                                                    End If
                                                End If

                                                If varijabla_1 = 1 Or parnost = 1 Then
                                                    If (Microsoft.VisualBasic.Left(split_stringa(varijabla_1), 1) <> "C") Then
                                                        MsgBox(Lista_Prijevod_Hidraulika.Item(477) & ID_kanala, MsgBoxStyle.OkOnly, "ElneVo - Upozorenje")
                                                        acTrans.Dispose()
                                                        Exit Sub
                                                    End If
                                                End If
                                            Next

                                            ' The first R entry decides placement:
                                            ' vrati_broj_lejera_ro turns it into an ID compared
                                            ' with the channel's own ID, and a channel that
                                            ' resolves to itself is a root.
                                            Dim ID_KLJ = vrati_broj_lejera_ro(split_stringa(0))
                                            If ID_kanala = ID_KLJ Then
                                                ' A root gets one top-level node in each tree per
                                                ' LISTA_BROJEVA entry equal to its ID, and its name
                                                ' goes to POMOCNA in step with those nodes.
                                                LISTA_ID_KANALA.Add(ID_KLJ)

                                                For varijabla_1 = 0 To LISTA_BROJEVA.Count - 1

                                                    If ID_KLJ = LISTA_BROJEVA.Item(varijabla_1) Then
                                                        Dim newNode As TreeNode = New TreeNode(LISTA_IMENA.Item(varijabla_1))
                                                        frm_H.TreeView1.Nodes.Add(newNode)
                                                        Dim newNode10 As TreeNode = New TreeNode(LISTA_IMENA.Item(varijabla_1))
                                                        frm_H.TreeView2.Nodes.Add(newNode10)
                                                        LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA.Add(LISTA_IMENA.Item(varijabla_1))

                                                    End If

                                                Next
                                            Else
                                                ' Otherwise the channel waits as a child of ID_KLJ.
                                                ' The three pending lists stay aligned only when the
                                                ' ID matches exactly one LISTA_BROJEVA entry,
                                                ' because the name list grows once per match while
                                                ' the two ID lists grow once.
                                                LISTA_ID_KANALA2.Add(ID_kanala)
                                                LISTA_ID_KANALA_BROJEVA2.Add(ID_KLJ)
                                                For varijabla_2 = 0 To LISTA_BROJEVA.Count - 1
                                                    If ID_kanala = LISTA_BROJEVA.Item(varijabla_2) Then

                                                        lista_ime_kanala_za_formu1_TREEVIEW_2.Add(LISTA_IMENA.Item(varijabla_2))
                                                    End If
                                                Next
                                            End If

                                        End If

                                    Next
                                End If

                            End If


                        Else
                            ' Each ";"-separated ID goes through the same steps as a single ID:
                            ' its own suffixed selection, the same ";" and R/C checks with warning
                            ' 477 naming that part, and the same root-or-pending split. For
                            ' example, "12;15" runs the block for ElneVo_KANAL12 and then
                            ' ElneVo_KANAL15.
                            Dim split_stringa() As String = ID_kanala.Split(";")
                            For varijabla_45 = 0 To UBound(split_stringa)

                                Dim acBlkDefId51 As ObjectIdCollection = New ObjectIdCollection()

                                Dim acFilterTypes51(1) As TypedValue

                                acFilterTypes51.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                                acFilterTypes51.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL" & split_stringa(varijabla_45)), 1)

                                Dim acSelFilter51 As SelectionFilter = New SelectionFilter(acFilterTypes51)

                                Dim acDocEd51 As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                                Dim acSSPrompt51 As PromptSelectionResult
                                acSSPrompt51 = acDocEd51.SelectAll((acSelFilter51))

                                If acSSPrompt51.Status = PromptStatus.OK Then


                                    Dim acSSet51 As SelectionSet = acSSPrompt51.Value
                                    acBlkDefId51 = New ObjectIdCollection(acSSet51.GetObjectIds)
                                    For Each acObjId51 In acBlkDefId51
                                        Dim acMLine5 As Entity = acTrans.GetObject(acObjId51, OpenMode.ForRead)
                                        Dim IDK5 As Double = 0
                                        Dim acResBuf5 As ResultBuffer

                                        acResBuf5 = acMLine5.GetXDataForApplication("ElneVo_KANAL" & split_stringa(varijabla_45))
                                        If acResBuf5 Is Nothing Then
                                            acTrans.Dispose()
                                            Exit Sub
                                        Else
                                            Dim acRes5 As TypedValue
                                            Dim ID_kanala5 As String = ""
                                            Dim BROJAC_LAYERA As Double = 0
                                            For Each acRes5 In acResBuf5

                                                If BROJAC_LAYERA = 1 Then
                                                    ID_kanala5 = acRes5.Value.ToString

                                                End If
                                                BROJAC_LAYERA += 1
                                            Next
                                            If InStr(1, ID_kanala5, ";") = 0 Then
                                                MsgBox(Lista_Prijevod_Hidraulika.Item(477) & split_stringa(varijabla_45), MsgBoxStyle.OkOnly, "ElneVo - Upozorenje")
                                                acTrans.Dispose()
                                                Exit Sub
                                            End If


                                            Dim split_stringa5() As String
                                            split_stringa5 = ID_kanala5.Split(";")
                                            For varijabla_1 = 0 To UBound(split_stringa5)
                                                Dim parnost As Double = 2
                                                If Not (varijabla_1 < 2) Then
                                                    parnost = varijabla_1 Mod 2
                                                End If
                                                If varijabla_1 = 0 Or parnost = 0 Then
                                                    If (Microsoft.VisualBasic.Left(split_stringa5(varijabla_1), 1) <> "R") Then
                                                        MsgBox(Lista_Prijevod_Hidraulika.Item(477) & split_stringa(varijabla_45), MsgBoxStyle.OkOnly, "ElneVo - Upozorenje")
                                                        acTrans.Dispose()
                                                        Exit Sub
                                                    End If
                                                End If

                                                If varijabla_1 = 1 Or parnost = 1 Then
                                                    If (Microsoft.VisualBasic.Left(split_stringa5(varijabla_1), 1) <> "C") Then
                                                        MsgBox(Lista_Prijevod_Hidraulika.Item(477) & split_stringa(varijabla_45), MsgBoxStyle.OkOnly, "ElneVo - Upozorenje")
                                                        acTrans.Dispose()
                                                        Exit Sub
                                                    End If
                                                End If
                                            Next


                                            Dim ID_KLJ = vrati_broj_lejera_ro(split_stringa5(0))
                                            ' The root test compares the resolved ID with this one
                                            ' part, not with the whole ";"-separated value.
                                            If split_stringa(varijabla_45) = ID_KLJ Then
                                                LISTA_ID_KANALA.Add(ID_KLJ)


                                                For varijabla_1 = 0 To LISTA_BROJEVA.Count - 1
                                                    If ID_KLJ = LISTA_BROJEVA.Item(varijabla_1) Then
                                                        Dim newNode As TreeNode = New TreeNode(LISTA_IMENA.Item(varijabla_1))
                                                        frm_H.TreeView1.Nodes.Add(newNode)
                                                        Dim newNode10 As TreeNode = New TreeNode(LISTA_IMENA.Item(varijabla_1))
                                                        frm_H.TreeView2.Nodes.Add(newNode10)
                                                        LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA.Add(LISTA_IMENA.Item(varijabla_1))
                                                    End If
                                                Next
                                            Else

                                                LISTA_ID_KANALA2.Add(split_stringa(varijabla_45))
                                                LISTA_ID_KANALA_BROJEVA2.Add(ID_KLJ)
                                                For varijabla_2 = 0 To LISTA_BROJEVA.Count - 1

                                                    If split_stringa(varijabla_45) = LISTA_BROJEVA.Item(varijabla_2) Then
                                                        lista_ime_kanala_za_formu1_TREEVIEW_2.Add(LISTA_IMENA.Item(varijabla_2))
                                                    End If
                                                Next
                                            End If

                                        End If

                                    Next
                                End If
                            Next
                        End If

                    End If

                Next
            End If




            ' The passes below work only from the collected lists and no longer read the drawing.
            acTrans.Commit()
            acTrans.Dispose()


        End Using

        ' ##########################################################################################3
        Dim OBRISI_LIST_1 As New List(Of Integer)
        ' The first pass attaches pending children directly under top-level nodes. A child whose
        ' resolved ID equals a root's ID is added under the node whose text is that root's name,
        ' in both trees.
        For varijabla_2 = 0 To LISTA_ID_KANALA2.Count - 1

            For VAR_1 = 0 To LISTA_ID_KANALA.Count - 1
                If LISTA_ID_KANALA.Item(VAR_1) = LISTA_ID_KANALA_BROJEVA2.Item(varijabla_2) Then
                    Dim index1111 As Integer = 0
                    ' index1111 counts along with the For Each, so Nodes(index1111) is the node
                    ' currently being checked.
                    For Each node15 As TreeNode In frm_H.TreeView2.Nodes
                        If node15.Text = LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA.Item(VAR_1) Then
                            Dim newNode1011 As TreeNode = New TreeNode(lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2))
                            ' Name is set so the later Find calls, which search by Name, can
                            ' locate this node as a parent.
                            newNode1011.Name = lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2)
                            frm_H.TreeView2.Nodes(index1111).Nodes.Add(newNode1011)


                        End If
                        index1111 += 1
                    Next

                    index1111 = 0
                    For Each node16 As TreeNode In frm_H.TreeView1.Nodes
                        If node16.Text = LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA.Item(VAR_1) Then
                            Dim newNode1011 As TreeNode = New TreeNode(lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2))
                            newNode1011.Name = lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2)
                            frm_H.TreeView1.Nodes(index1111).Nodes.Add(newNode1011)

                            ' The bookkeeping runs inside the TreeView1 loop, once per matching
                            ' top-level node. It appends the child's ID, name and parent ID at one
                            ' shared index and records its pending index for removal.
                            LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA2.Add(LISTA_ID_KANALA2.Item(varijabla_2))
                            lista_ime_kanala_za_formu1_TREEVIEW_1.Add(lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2))
                            LISTA_KOTROL_cilindar_KANALA_za_formu1.Add(LISTA_ID_KANALA_BROJEVA2.Item(varijabla_2))
                            OBRISI_LIST_1.Add(varijabla_2)
                        End If
                        index1111 += 1
                    Next
                End If
            Next

        Next varijabla_2
        Dim pom1 As Double = 0
        ' OBRISI_LIST_1 holds pending indices in ascending order, and each RemoveAt shifts later
        ' items down by one, so pom1 subtracts the count already removed. For example, indices 1
        ' and 3 remove position 1 and then position 3 - 1 = 2, the item that started at 3.
        If OBRISI_LIST_1.Count > 0 Then
            For varijabla_2 = 0 To OBRISI_LIST_1.Count - 1

                LISTA_ID_KANALA2.RemoveAt(OBRISI_LIST_1.Item(varijabla_2) - pom1)
                lista_ime_kanala_za_formu1_TREEVIEW_2.RemoveAt(OBRISI_LIST_1.Item(varijabla_2) - pom1)
                LISTA_ID_KANALA_BROJEVA2.RemoveAt(OBRISI_LIST_1.Item(varijabla_2) - pom1)
                pom1 = pom1 + 1
            Next
        End If
        ' # do u je sada sve popunjeno treba tako ponavljati ukopodje


        OBRISI_LIST_1.Clear()

        Const ponavljanje = 5

        ' ponavljanje only makes brojac_3 nonzero so the loop starts. After each pass brojac_3
        ' becomes the number of children attached in that pass, so the loop runs until a pass
        ' attaches none, with no fixed limit of five.
        Dim brojac_3 As Double = ponavljanje

        While brojac_3 > 0

            ' Attaches pending children whose resolved ID matches an already placed child. The
            ' inner limit is read each time the inner loop starts, so a child placed earlier in
            ' the same pass can already be a parent for later pending entries. For example, with
            ' root 1 and pending [4 under 3, 3 under 2] after 2 is placed, one pass attaches 3,
            ' the next attaches 4, and a third pass finds nothing and ends the loop.
            For varijabla_2 = 0 To LISTA_ID_KANALA2.Count - 1

                For VAR_1 = 0 To LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA2.Count - 1
                    If LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA2.Item(VAR_1) = LISTA_ID_KANALA_BROJEVA2.Item(varijabla_2) Then


                        ' Find matches the Name key at every depth. Taking element 0 requires the
                        ' parent's name to be found, and with duplicate names only the first match
                        ' receives the child.
                        Dim nove_node_new As TreeNode() = frm_H.TreeView2.Nodes.Find(lista_ime_kanala_za_formu1_TREEVIEW_1.Item(VAR_1), True)
                        Dim NOVI_node As TreeNode = New TreeNode(lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2))
                        NOVI_node.Name = lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2)
                        nove_node_new(0).Nodes.Add(NOVI_node)


                        Dim nove_node_new1 As TreeNode() = frm_H.TreeView1.Nodes.Find(lista_ime_kanala_za_formu1_TREEVIEW_1.Item(VAR_1), True)
                        Dim NOVI_node1 As TreeNode = New TreeNode(lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2))
                        NOVI_node1.Name = lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2)
                        nove_node_new1(0).Nodes.Add(NOVI_node1)

                        LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA2.Add(LISTA_ID_KANALA2.Item(varijabla_2))
                        lista_ime_kanala_za_formu1_TREEVIEW_1.Add(lista_ime_kanala_za_formu1_TREEVIEW_2.Item(varijabla_2))
                        LISTA_KOTROL_cilindar_KANALA_za_formu1.Add(LISTA_ID_KANALA_BROJEVA2.Item(varijabla_2))
                        OBRISI_LIST_1.Add(varijabla_2)
                    End If
                Next
            Next varijabla_2


            pom1 = 0
            ' The pending lists are untouched during the pass and shrink only here, so the For
            ' limits above stay valid.
            brojac_3 = OBRISI_LIST_1.Count

            If OBRISI_LIST_1.Count > 0 Then

                For varijabla_2 = 0 To OBRISI_LIST_1.Count - 1

                    LISTA_ID_KANALA2.RemoveAt(OBRISI_LIST_1.Item(varijabla_2) - pom1)
                    lista_ime_kanala_za_formu1_TREEVIEW_2.RemoveAt(OBRISI_LIST_1.Item(varijabla_2) - pom1)
                    LISTA_ID_KANALA_BROJEVA2.RemoveAt(OBRISI_LIST_1.Item(varijabla_2) - pom1)

                    pom1 = pom1 + 1
                Next
            End If


            ' Emptied so the next pass records only its own attachments.
            OBRISI_LIST_1.Clear()

        End While

        Dim pomocna_ime As String = ""
        For varijabla_2 = 0 To LISTA_IMENA.Count - 1
            For varijabla_4 = 0 To LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA.Count - 1
                ' The comparison always uses POMOCNA item 0, so the number, name and type shown
                ' come from the first root channel. If several LISTA_IMENA entries share that
                ' name, the last one found wins.
                If LISTA_UKUPNA_ime_kanala_za_formu1_TREEVIEW_2_POMOCNA.Item(0) = LISTA_IMENA.Item(varijabla_2) Then

                    frm_H.TextBox1.Text = LISTA_BROJEVA.Item(varijabla_2)
                    frm_H.TextBox2.Text = LISTA_IMENA.Item(varijabla_2)
                    frm_H.TextBox3.Text = LISTA_TIPA.Item(varijabla_2)
                    ' This name selects the ListView1 rows below.
                    pomocna_ime = LISTA_IMENA.Item(varijabla_2)

                End If
            Next
        Next

        ''####################################################################

        ' prodji kroz liste okana i napravi novi 
        frm_H.ListView1.Items.Clear()
        Dim broj_brojac As Double = 0
        For VAR_1 = 0 To LISTA_IMENA_OKNA_IMENA.Count - 1
            ' The guard keeps VAR_1 + 1 inside the list, so the last entry is never the start of a
            ' pair.
            If (VAR_1 + 1) <= LISTA_IMENA_OKNA_IMENA.Count - 1 Then

                If LISTA_IMENA_OKNA_IMENA.Item(VAR_1) = pomocna_ime Then
                    ' A row is added for every pair of consecutive entries that both carry the
                    ' name, and the pairs overlap. For example, names [A, A, A, B] with A selected
                    ' give rows for positions (0,1) and (1,2).
                    If LISTA_IMENA_OKNA_IMENA.Item(VAR_1 + 1) = pomocna_ime Then

                        If broj_brojac = 0 Then
                            ' Only the first matching pair sets the two ZOOM points.
                            ZOOM1 = LISTA_TOCAKA_OKNA.Item(VAR_1)
                            ZOOM2 = LISTA_TOCAKA_OKNA.Item(VAR_1 + 1)
                        End If

                        broj_brojac = broj_brojac + 1


                        Dim newNode As New ListViewItem
                        ' The row text is a running count that starts at 1, matching the 1-based
                        ' number kept in TextBox4.
                        newNode = frm_H.ListView1.Items.Add(broj_brojac.ToString)
                        ' Zatim ovoj novo?kreiranoj stavci ListViewa dodajem Subitems
                        newNode.SubItems.Add(LISTA_IMENA_OKNA.Item(VAR_1))
                        newNode.SubItems.Add(LISTA_IMENA_OKNA.Item(VAR_1 + 1))

                    End If
                End If

            End If
        Next
        ' Row 1 is selected by default: every row's first cell is reset to the window color, then
        ' row index TextBox4 - 1 = 0 is shown in orange.
        frm_H.TextBox4.Text = "1"

        On Error Resume Next
        For VAR_1 = 0 To frm_H.ListView1.Items.Count - 1
            frm_H.ListView1.Items(VAR_1).SubItems(0).BackColor = SystemColors.Window
        Next VAR_1
        Dim varijabla8 As Integer
        varijabla8 = CInt(frm_H.TextBox4.Text) - 1
        frm_H.ListView1.Items(varijabla8).SubItems(0).BackColor = System.Drawing.Color.Orange


        ' The identifier returned for the channel number and selected row is shown in Label31 and
        ' used to fetch the stored ";"-separated values.
        Dim ID_kanala2 As String = oib_selektirane_cijevi(frm_H.TextBox1.Text, frm_H.TextBox4.Text)
        frm_H.Label31.Text = ID_kanala2
        Dim VRIJEDNOSTI_POMOC As String = Module1_h.GET_ESSxHIDRO(ID_kanala2)

        If InStr(1, VRIJEDNOSTI_POMOC, ";") = 0 Then


            ' Default with 18 fields, one per control below: indices 0–2 are numbers, then three
            ' names each followed by three numbers (3 with 4–6, 7 with 8–10, 11 with 12–14), and
            ' then 15–17.
            VRIJEDNOSTI_POMOC = "0;0;0;Asfalt;0.90;0;0;Trava;0.4;0;0;Krov;1;0;0;0;0;0"

        End If
        Dim Decimala As Double
        Decimala = 0.6
        ' 0.6 is turned into text with the current culture, so its second character shows that
        ' culture's decimal separator. The stored string is switched to the same separator; for
        ' example, under a comma culture "0.90" becomes "0,90" before CDbl reads it.
        If Mid(Decimala.ToString, 2, 1) = "." Then
            VRIJEDNOSTI_POMOC = VRIJEDNOSTI_POMOC.Replace(",", ".")
        End If

        If Mid(Decimala.ToString, 2, 1) = "," Then
            VRIJEDNOSTI_POMOC = VRIJEDNOSTI_POMOC.Replace(".", ",")
        End If
        Dim split_stringaH() As String = VRIJEDNOSTI_POMOC.Split(";")
        ' Fields go to controls by index. A string with fewer than 18 fields leaves the remaining
        ' controls as they were, and fields past index 17 are ignored.
        For VARIJABLA_0 = 0 To UBound(split_stringaH)

            If VARIJABLA_0 = 0 Then
                ' Setting NumericUpDown.Value outside its Minimum–Maximum range raises an error,
                ' which is skipped here, so that control keeps its previous value.
                frm_H.NumericUpDown3.Value = CDbl(split_stringaH(VARIJABLA_0)) 'EtI
            End If
            If VARIJABLA_0 = 1 Then
                frm_H.NumericUpDown4.Value = CDbl(split_stringaH(VARIJABLA_0)) 'EtI2
            End If
            If VARIJABLA_0 = 2 Then
                frm_H.NumericUpDown5.Value = CDbl(split_stringaH(VARIJABLA_0)) 'EtI3
            End If
            If VARIJABLA_0 = 3 Then
                ' Text fields at 3, 7, 11 and 15 are written as stored, without conversion.
                frm_H.ComboBox1.Text = split_stringaH(VARIJABLA_0)  ' T1
            End If
            If VARIJABLA_0 = 4 Then
                frm_H.NumericUpDown6.Value = CDbl(split_stringaH(VARIJABLA_0)) 'Ei
            End If

            If VARIJABLA_0 = 5 Then
                frm_H.NumericUpDown12.Value = CDbl(split_stringaH(VARIJABLA_0)) 'EM1
            End If

            If VARIJABLA_0 = 6 Then
                frm_H.NumericUpDown7.Value = CDbl(split_stringaH(VARIJABLA_0)) 'EtII
            End If
            If VARIJABLA_0 = 7 Then
                frm_H.ComboBox2.Text = split_stringaH(VARIJABLA_0) ' T2
            End If
            If VARIJABLA_0 = 8 Then
                frm_H.NumericUpDown8.Value = CDbl(split_stringaH(VARIJABLA_0))
            End If
            If VARIJABLA_0 = 9 Then
                frm_H.NumericUpDown13.Value = CDbl(split_stringaH(VARIJABLA_0))
            End If

            If VARIJABLA_0 = 10 Then
                frm_H.NumericUpDown9.Value = CDbl(split_stringaH(VARIJABLA_0))
            End If
            If VARIJABLA_0 = 11 Then
                frm_H.ComboBox3.Text = split_stringaH(VARIJABLA_0)
            End If
            If VARIJABLA_0 = 12 Then
                frm_H.NumericUpDown10.Value = CDbl(split_stringaH(VARIJABLA_0))
            End If
            If VARIJABLA_0 = 13 Then
                frm_H.NumericUpDown14.Value = CDbl(split_stringaH(VARIJABLA_0))
            End If
            If VARIJABLA_0 = 14 Then
                frm_H.NumericUpDown11.Value = CDbl(split_stringaH(VARIJABLA_0))
            End If
            If VARIJABLA_0 = 15 Then
                frm_H.TextBox5.Text = split_stringaH(VARIJABLA_0)
            End If

            If VARIJABLA_0 = 16 Then
                frm_H.NumericUpDown15.Value = CDbl(split_stringaH(VARIJABLA_0))
            End If
            If VARIJABLA_0 = 17 Then
                frm_H.NumericUpDown16.Value = CDbl(split_stringaH(VARIJABLA_0))
            End If

        Next


    End Sub


End Module
