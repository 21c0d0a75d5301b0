' Reads and rewrites xdata on entities in the active ZwCAD document. Each method builds a
' selection filter from an entity type plus registered app names, runs SelectAll, then walks each
' result buffer by position. SET_ESSxHIDRO opens matching lines for write and replaces one field
' while carrying the others over; the other three methods only read. UTVRDIVANJE_FLIP_KANALA reads
' a "1"/"0" flag from a channel-settings circle. Both oibovi_postojeceg_kanala methods read a
' ";"-separated chain from a channel circle and call the flag lookup after their own transaction
' has closed, so the chain comes back in stored or reversed order. Every method takes the active
' document afresh and opens its own transaction, so calls share no state.
Imports System.IO.Ports
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD
Imports ZwSoft.Customization

Partial Module Module1_h

    ''' <summary>
    ''' Rewrites field 25 of the "ElneVo" xdata on every matching line whose field 2 is "CIJEV",
    ''' keeping the other fields. The return value is always "0", whether lines were found,
    ''' rewritten or skipped.
    ''' </summary>
    Public Function SET_ESSxHIDRO(ByVal OIB As String, ByVal ESSX_PODATAK25 As String) As String

        ' The active document is looked up at each call, so the method works on whichever drawing
        ' is current when it runs.
        Dim acDoc As Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database


        ' All reads and xdata rewrites happen in this one transaction and become permanent only
        ' when Commit runs after the loop.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' ovdje stavio select ako se oib promjenio  i update svih elemenata s oib - ovima prikopčano

            Dim kolekcija_VALjkova As ObjectIdCollection
            kolekcija_VALjkova = New ObjectIdCollection


            ' Three filter entries sit at indices 0 to 2: the entity type LINE, then the two
            ' registered app names "ElneVo" and the one passed in OIB.
            Dim sfEnts(2) As TypedValue ' dimenzija filtera
            sfEnts.SetValue(New TypedValue(DxfCode.Start, "LINE"), 0)
            sfEnts.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 1)
            sfEnts.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, OIB), 2)
            Dim esSelFilter As SelectionFilter
            esSelFilter = New SelectionFilter(sfEnts)

            Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ' SelectAll scans the whole drawing with the filter, without prompting. When nothing
            ' matches, the status is not OK, so the method goes straight to Commit and returns
            ' "0".
            Dim selectionRes As PromptSelectionResult = ed.SelectAll(esSelFilter)
            ' Do nothing unless the user input is OK (not cancelled)
            If selectionRes.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionRes.Value

                kolekcija_VALjkova = New ObjectIdCollection(selectionSet.GetObjectIds())

                For Each oid_CIJEV As ObjectId In kolekcija_VALjkova
                    ' Declared for each line, so a field missing from a shorter xdata list is "0"
                    ' and not the value read from the previous line.
                    Dim ESSX_PODATAK1 As String = "0"
                    Dim ESSX_PODATAK2 As String = "0"
                    Dim ESSX_PODATAK3 As String = "0"
                    Dim ESSX_PODATAK4 As String = "0"
                    Dim ESSX_PODATAK5 As String = "0"
                    Dim ESSX_PODATAK6 As String = "0"
                    Dim ESSX_PODATAK7 As String = "0"
                    Dim ESSX_PODATAK8 As String = "0"
                    Dim ESSX_PODATAK9 As String = "0"
                    Dim ESSX_PODATAK10 As String = "0"
                    Dim ESSX_PODATAK11 As String = "0"
                    Dim ESSX_PODATAK12 As String = "0"
                    Dim ESSX_PODATAK13 As String = "0"
                    Dim ESSX_PODATAK14 As String = "0"
                    Dim ESSX_PODATAK15 As String = "0"
                    Dim ESSX_PODATAK16 As String = "0"
                    Dim ESSX_PODATAK17 As String = "0"
                    Dim ESSX_PODATAK18 As String = "0"
                    Dim ESSX_PODATAK19 As String = "0"
                    Dim ESSX_PODATAK20 As String = "0"
                    Dim ESSX_PODATAK21 As String = "0"
                    Dim ESSX_PODATAK22 As String = "0"
                    Dim ESSX_PODATAK23 As String = "0"
                    Dim ESSX_PODATAK24 As String = "0"
                    Dim ESSX_PODATAK25_STARI As String = "0"
                    Dim ESSX_PODATAK26 As String = "0"
                    Dim ESSX_PODATAK27 As String = "0"
                    Dim ESSX_PODATAK28 As String = "0"
                    Dim ESSX_PODATAK29 As String = "0"
                    Dim ESSX_PODATAK30 As String = "0"

                    ' The line is opened ForWrite because its XData may be replaced at the end of
                    ' this pass. Lines whose field 2 turns out not to be "CIJEV" are opened for
                    ' write but left unchanged.
                    Dim ent_val_podatak As Entity = acTrans.GetObject(oid_CIJEV, OpenMode.ForWrite)
                    ' Position 0 of the buffer is the "ElneVo" app name entry, so field N is at
                    ' position N.
                    Dim brojac_podatak As Integer = 0
                    ' Only the "ElneVo" part of the entity's xdata is fetched; xdata under the OIB
                    ' app name is neither read nor changed here.
                    Dim rb As ResultBuffer = ent_val_podatak.GetXDataForApplication("ElneVo")

                    ' Leaving here disposes the transaction before Commit, which aborts it, so
                    ' xdata already rewritten on earlier lines in this call is not saved. The
                    ' Integer 0 is returned as the String "0".
                    If rb Is Nothing Then
                        acTrans.Dispose()
                        Return 0
                    End If

                    ' Each entry is copied by its position in the buffer: position 1 goes to
                    ' ESSX_PODATAK1, and so on up to 30, whatever its TypedValue type, turned into
                    ' text by ToString. Entries past position 30 are counted but not kept.
                    Dim rbIter As ResultBufferEnumerator = rb.GetEnumerator()

                    While rbIter.MoveNext
                        Dim tv As TypedValue = rbIter.Current
                        If brojac_podatak = 1 Then
                            ESSX_PODATAK1 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 2 Then
                            ESSX_PODATAK2 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 3 Then
                            ESSX_PODATAK3 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 4 Then
                            ESSX_PODATAK4 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 5 Then
                            ESSX_PODATAK5 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 6 Then
                            ESSX_PODATAK6 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 7 Then
                            ESSX_PODATAK7 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 8 Then
                            ESSX_PODATAK8 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 9 Then
                            ESSX_PODATAK9 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 10 Then
                            ESSX_PODATAK10 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 11 Then
                            ESSX_PODATAK11 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 12 Then
                            ESSX_PODATAK12 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 13 Then
                            ESSX_PODATAK13 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 14 Then
                            ESSX_PODATAK14 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 15 Then
                            ESSX_PODATAK15 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 16 Then
                            ESSX_PODATAK16 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 17 Then
                            ESSX_PODATAK17 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 18 Then
                            ESSX_PODATAK18 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 19 Then
                            ESSX_PODATAK19 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 20 Then
                            ESSX_PODATAK20 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 21 Then
                            ESSX_PODATAK21 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 22 Then
                            ESSX_PODATAK22 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 23 Then
                            ESSX_PODATAK23 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 24 Then
                            ESSX_PODATAK24 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 25 Then
                            ESSX_PODATAK25_STARI = tv.Value.ToString()
                        End If
                        If brojac_podatak = 26 Then
                            ESSX_PODATAK26 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 27 Then
                            ESSX_PODATAK27 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 28 Then
                            ESSX_PODATAK28 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 29 Then
                            ESSX_PODATAK29 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 30 Then
                            ESSX_PODATAK30 = tv.Value.ToString()
                        End If

                        ' The counter advances for every entry, including the app name at position
                        ' 0, which keeps positions and field numbers aligned.
                        brojac_podatak = brojac_podatak + 1
                    End While

                    ' R is a fixed 0.6 whose ToString follows the current culture, so its second
                    ' character is that culture's decimal separator: "0.6" gives "." and "0,6"
                    ' gives ",".
                    Dim R As Double
                    R = 0.6
                    ' With "." as the separator, commas in fields 2 to 30 become dots, so "12,5"
                    ' becomes "12.5". Field 1 is never converted, and every comma in a field is
                    ' replaced, not only a decimal one.
                    If Mid(R.ToString, 2, 1) = "." Then
                        ESSX_PODATAK2 = ESSX_PODATAK2.Replace(",", ".")
                        ESSX_PODATAK3 = ESSX_PODATAK3.Replace(",", ".")
                        ESSX_PODATAK4 = ESSX_PODATAK4.Replace(",", ".")
                        ESSX_PODATAK5 = ESSX_PODATAK5.Replace(",", ".")
                        ESSX_PODATAK6 = ESSX_PODATAK6.Replace(",", ".")
                        ESSX_PODATAK7 = ESSX_PODATAK7.Replace(",", ".")
                        ESSX_PODATAK8 = ESSX_PODATAK8.Replace(",", ".")
                        ESSX_PODATAK9 = ESSX_PODATAK9.Replace(",", ".")
                        ESSX_PODATAK10 = ESSX_PODATAK10.Replace(",", ".")
                        ESSX_PODATAK11 = ESSX_PODATAK11.Replace(",", ".")
                        ESSX_PODATAK12 = ESSX_PODATAK12.Replace(",", ".")
                        ESSX_PODATAK13 = ESSX_PODATAK13.Replace(",", ".")
                        ESSX_PODATAK14 = ESSX_PODATAK14.Replace(",", ".")
                        ESSX_PODATAK15 = ESSX_PODATAK15.Replace(",", ".")
                        ESSX_PODATAK16 = ESSX_PODATAK16.Replace(",", ".")
                        ESSX_PODATAK17 = ESSX_PODATAK17.Replace(",", ".")
                        ESSX_PODATAK18 = ESSX_PODATAK18.Replace(",", ".")
                        ESSX_PODATAK19 = ESSX_PODATAK19.Replace(",", ".")
                        ESSX_PODATAK20 = ESSX_PODATAK20.Replace(",", ".")
                        ESSX_PODATAK21 = ESSX_PODATAK21.Replace(",", ".")
                        ESSX_PODATAK22 = ESSX_PODATAK22.Replace(",", ".")
                        ESSX_PODATAK23 = ESSX_PODATAK23.Replace(",", ".")
                        ESSX_PODATAK24 = ESSX_PODATAK24.Replace(",", ".")
                        ESSX_PODATAK25_STARI = ESSX_PODATAK25_STARI.Replace(",", ".")
                        ESSX_PODATAK26 = ESSX_PODATAK26.Replace(",", ".")
                        ESSX_PODATAK27 = ESSX_PODATAK27.Replace(",", ".")
                        ESSX_PODATAK28 = ESSX_PODATAK28.Replace(",", ".")
                        ESSX_PODATAK29 = ESSX_PODATAK29.Replace(",", ".")
                        ESSX_PODATAK30 = ESSX_PODATAK30.Replace(",", ".")
                    End If
                    ' With "," as the separator, dots in fields 2 to 30 become commas, so "12.5"
                    ' becomes "12,5". At most one of the two blocks runs, since the character
                    ' cannot be both.
                    If Mid(R.ToString, 2, 1) = "," Then
                        ESSX_PODATAK2 = ESSX_PODATAK2.Replace(".", ",")
                        ESSX_PODATAK3 = ESSX_PODATAK3.Replace(".", ",")
                        ESSX_PODATAK4 = ESSX_PODATAK4.Replace(".", ",")
                        ESSX_PODATAK5 = ESSX_PODATAK5.Replace(".", ",")
                        ESSX_PODATAK6 = ESSX_PODATAK6.Replace(".", ",")
                        ESSX_PODATAK7 = ESSX_PODATAK7.Replace(".", ",")
                        ESSX_PODATAK8 = ESSX_PODATAK8.Replace(".", ",")
                        ESSX_PODATAK9 = ESSX_PODATAK9.Replace(".", ",")
                        ESSX_PODATAK10 = ESSX_PODATAK10.Replace(".", ",")
                        ESSX_PODATAK11 = ESSX_PODATAK11.Replace(".", ",")
                        ESSX_PODATAK12 = ESSX_PODATAK12.Replace(".", ",")
                        ESSX_PODATAK13 = ESSX_PODATAK13.Replace(".", ",")
                        ESSX_PODATAK14 = ESSX_PODATAK14.Replace(".", ",")
                        ESSX_PODATAK15 = ESSX_PODATAK15.Replace(".", ",")
                        ESSX_PODATAK16 = ESSX_PODATAK16.Replace(".", ",")
                        ESSX_PODATAK17 = ESSX_PODATAK17.Replace(".", ",")
                        ESSX_PODATAK18 = ESSX_PODATAK18.Replace(".", ",")
                        ESSX_PODATAK19 = ESSX_PODATAK19.Replace(".", ",")
                        ESSX_PODATAK20 = ESSX_PODATAK20.Replace(".", ",")
                        ESSX_PODATAK21 = ESSX_PODATAK21.Replace(".", ",")
                        ESSX_PODATAK22 = ESSX_PODATAK22.Replace(".", ",")
                        ESSX_PODATAK23 = ESSX_PODATAK23.Replace(".", ",")
                        ESSX_PODATAK24 = ESSX_PODATAK24.Replace(".", ",")
                        ESSX_PODATAK25_STARI = ESSX_PODATAK25_STARI.Replace(".", ",")
                        ESSX_PODATAK26 = ESSX_PODATAK26.Replace(".", ",")
                        ESSX_PODATAK27 = ESSX_PODATAK27.Replace(".", ",")
                        ESSX_PODATAK28 = ESSX_PODATAK28.Replace(".", ",")
                        ESSX_PODATAK29 = ESSX_PODATAK29.Replace(".", ",")
                        ESSX_PODATAK30 = ESSX_PODATAK30.Replace(".", ",")
                    End If


                    ' ZAPISIVANJE PODATAKA VALJKA

                    If ESSX_PODATAK2 = "CIJEV" Then

                        ' Only lines whose field 2 is "CIJEV" are rewritten; the separator swap
                        ' never alters that word. The array has 31 slots (0 to 30): slot 0 holds
                        ' the app name and slots 1 to 30 hold the fields. The new xdata therefore
                        ' always has exactly 30 fields, with any field missing from the old buffer
                        ' written as "0".
                        Dim nizCIJEV(30) As TypedValue
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 0)
                        ' Every field is written as an ASCII string, whatever type it had before,
                        ' using the text produced by ToString and the separator swap above.
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK1), 1)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK2), 2)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK3), 3)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK4), 4)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK5), 5)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK6), 6)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK7), 7)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK8), 8)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK9), 9)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK10), 10)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK11), 11)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK12), 12)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK13), 13)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK14), 14)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK15), 15)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK16), 16)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK17), 17)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK18), 18)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK19), 19)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK20), 20)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK21), 21)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK22), 22)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK23), 23)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK24), 24)
                        ' Field 25 is the only one taken from the caller. The ESSX_PODATAK25
                        ' argument goes in as passed, without the separator swap applied to the
                        ' other fields.
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK25), 25)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK26), 26)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK27), 27)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK28), 28)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK29), 29)
                        nizCIJEV.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ESSX_PODATAK30), 30)


                        Dim rbb As New ResultBuffer(nizCIJEV)

                        ' Assigning XData replaces the xdata of the app named in the buffer
                        ' ("ElneVo"). Xdata under other app names, such as the OIB one used in the
                        ' filter, is kept.
                        ent_val_podatak.XData = rbb

                    End If
                Next

            End If

            ' Commit saves all XData replacements from the loop at once. The Dispose that follows
            ' and the end of the Using both release this same transaction.
            acTrans.Commit()
            acTrans.Dispose()

        End Using
        ' The Integer 0 is converted to the String "0", the only value this method returns.
        Return 0

    End Function

    ''' <summary>
    ''' Returns "1" only when field 3 of the "ElneVo_KANAL_POSTAVKE_" + BROJ_KAN xdata on a channel
    ''' circle is exactly "1". Any other value, a missing field, no circle or no xdata gives "0".
    ''' </summary>
    Public Function UTVRDIVANJE_FLIP_KANALA(ByVal BROJ_KAN As String) As String
        Dim acDoc As Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' The transaction is read-only in effect, since the circle is opened ForRead. The returns
        ' inside the loop leave through the Using, which disposes it.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim KANAL As String = "Kanal_" + BROJ_KAN
            Dim esX_PODATAK1 As String = "Mjesoviti"
            ' esX_PODATAK2 starts as "0", so a buffer without a position 3 leaves the flag off.
            Dim esX_PODATAK2 As String = "0"

            Dim kolekcija_VALjkova As ObjectIdCollection
            kolekcija_VALjkova = New ObjectIdCollection


            Dim sfEnts(1) As TypedValue ' dimenzija filtera
            ' The type entry "Circle," and the app name narrow the search to one channel's
            ' settings circles; for BROJ_KAN "3" the app name is "ElneVo_KANAL_POSTAVKE_3".
            sfEnts.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
            sfEnts.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL_POSTAVKE_" + BROJ_KAN), 1)
            Dim esSelFilter As SelectionFilter
            esSelFilter = New SelectionFilter(sfEnts)

            Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ' When no circle matches, the status is not OK, so control falls through to Commit and
            ' the final "0".
            Dim selectionRes As PromptSelectionResult = ed.SelectAll(esSelFilter)
            ' Do nothing unless the user input is OK (not cancelled)
            If selectionRes.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionRes.Value


                kolekcija_VALjkova = New ObjectIdCollection(selectionSet.GetObjectIds()) ' get first circle
                ' Both branches at the end of the loop body return, so only the first circle in
                ' the selection is read; any other circle with the same app name is ignored.
                For Each oid_CIJEV As ObjectId In kolekcija_VALjkova


                    ' The circle is opened only for reading; nothing is written to it.
                    Dim ent_val_podatak As Entity = acTrans.GetObject(oid_CIJEV, OpenMode.ForRead)
                    Dim brojac_podatak As Integer = 0
                    Dim rb As ResultBuffer = ent_val_podatak.GetXDataForApplication("ElneVo_KANAL_POSTAVKE_" + BROJ_KAN)

                    ' A circle with no xdata for this app counts as flag off.
                    If rb Is Nothing Then
                        acTrans.Dispose()
                        Return "0"
                    End If

                    Dim rbIter As ResultBufferEnumerator = rb.GetEnumerator()

                    ' Position 0 is the app name. Positions 1, 2 and 3 land in KANAL, esX_PODATAK1
                    ' and esX_PODATAK2, and later positions are skipped.
                    While rbIter.MoveNext
                        Dim tv As TypedValue = rbIter.Current
                        If brojac_podatak = 1 Then
                            KANAL = tv.Value.ToString()
                        End If
                        If brojac_podatak = 2 Then
                            esX_PODATAK1 = tv.Value.ToString()
                        End If
                        If brojac_podatak = 3 Then
                            esX_PODATAK2 = tv.Value.ToString()
                        End If

                        brojac_podatak = brojac_podatak + 1
                    End While

                    ' The comparison is an exact text match: "1" gives "1", while "01", " 1" or
                    ' "true" give "0".
                    If esX_PODATAK2 = "1" Then
                        Return "1"
                    Else
                        Return "0"
                    End If

                Next

            End If
            acTrans.Commit()
        End Using
        ' This is reached only when the selection status was not OK, meaning no circle matched.
        Return "0"

    End Function


    ''' <summary>
    ''' Returns the ";"-separated ID chain stored in field 1 of the "ElneVo_KANAL" + BROJ_S xdata.
    ''' The chain comes back in stored order when the channel is not flipped and reversed when it
    ''' is. The flip flag sits under a different app name, "ElneVo_KANAL_POSTAVKE_" + BROJ_S, keyed
    ''' by the same number.
    ''' </summary>
    Public Function oibovi_postojeceg_kanala(ByVal BROJ_S As String) As String ' POSTOJEĆI kanal oibovi prema skretnikc odvojno lijeva i desna odvojka
        Dim acDoc As Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' The chain starts empty, so an empty string comes back when no circle matches.
        Dim OIB_POSTOJECEG_KANALA As String = ""
        Dim flip_kanala As String
        ' This transaction is closed before UTVRDIVANJE_FLIP_KANALA runs. That call starts its own
        ' transaction, so the two never overlap.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim kolekcija_VALjkova As ObjectIdCollection
            kolekcija_VALjkova = New ObjectIdCollection


            Dim sfEnts(1) As TypedValue ' dimenzija filtera
            sfEnts.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
            ' This app name has no underscore before the number, so BROJ_S "7" gives
            ' "ElneVo_KANAL7", whereas the flag lookup uses "ElneVo_KANAL_POSTAVKE_7".
            sfEnts.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL" + BROJ_S), 1)
            Dim esSelFilter As SelectionFilter
            esSelFilter = New SelectionFilter(sfEnts)

            Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim selectionRes As PromptSelectionResult = ed.SelectAll(esSelFilter)

            ' Do nothing unless the user input is OK (not cancelled)
            If selectionRes.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionRes.Value

                kolekcija_VALjkova = New ObjectIdCollection(selectionSet.GetObjectIds()) ' get first circle

                ' Unlike the flag lookup, this loop visits every matching circle. Each one
                ' overwrites OIB_POSTOJECEG_KANALA, so with several circles the last in selection
                ' order wins.
                For Each oid_KANAL As ObjectId In kolekcija_VALjkova

                    Dim ent_krug_podatak As Entity = acTrans.GetObject(oid_KANAL, OpenMode.ForRead)
                    Dim brojac_podatak As Integer = 0
                    Dim rb As ResultBuffer = ent_krug_podatak.GetXDataForApplication("ElneVo_KANAL" + BROJ_S)

                    ' Returning here skips the flip check, so whatever was read so far (empty if
                    ' this is the first circle) comes back in stored order.
                    If rb Is Nothing Then
                        acTrans.Dispose()
                        Return OIB_POSTOJECEG_KANALA
                    End If

                    Dim rbIter As ResultBufferEnumerator = rb.GetEnumerator()

                    ' Only position 1, the first field after the app name, is kept as the chain.
                    While rbIter.MoveNext
                        Dim tv As TypedValue = rbIter.Current
                        If brojac_podatak = 1 Then
                            OIB_POSTOJECEG_KANALA = tv.Value.ToString()
                        End If

                        brojac_podatak = brojac_podatak + 1
                    End While

                Next
            End If
            acTrans.Commit()
            acTrans.Dispose()
        End Using

        ' The flag lookup uses the same number under the settings app name and yields only "1" or
        ' "0".
        flip_kanala = UTVRDIVANJE_FLIP_KANALA(BROJ_S)

        ' Flag "0" means stored order, so the Else branch handles only "1".
        If flip_kanala = "0" Then

            Return OIB_POSTOJECEG_KANALA

        Else

            ' Empty segments are kept, so "A;;B" reverses to "B;;A".
            Dim array_OIB As String() = OIB_POSTOJECEG_KANALA.Split(";"c)
            Dim text_za_slanje As String = ""
            Dim iD As Integer = UBound(array_OIB)
            For I = 0 To UBound(array_OIB)
                If I = 0 Then
                    text_za_slanje = array_OIB(iD)
                Else
                    text_za_slanje = text_za_slanje + ";" + array_OIB(iD)
                End If
                If Not iD = 0 Then
                    iD = iD - 1
                End If
            Next
            Return text_za_slanje

        End If


    End Function

    ''' <summary>
    ''' Mirrors oibovi_postojeceg_kanala with the flag test inverted: it returns the stored chain
    ''' when the channel is flipped and the reversed chain when it is not. For the same BROJ_S, the
    ''' two methods therefore give opposite orders, except when the early return below hands back
    ''' the stored value unreversed in both.
    ''' </summary>
    Public Function oibovi_postojeceg_kanala_obrnuto(ByVal BROJ_S As String) As String ' POSTOJEĆI kanal oibovi prema skretnikc odvojno lijeva i desna odvojka
        Dim acDoc As Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim OIB_POSTOJECEG_KANALA As String = ""
        Dim flip_kanala As String

        ' The read path is the same as in oibovi_postojeceg_kanala: every matching circle is
        ' visited, and the last one read supplies field 1.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim kolekcija_VALjkova As ObjectIdCollection
            kolekcija_VALjkova = New ObjectIdCollection


            Dim sfEnts(1) As TypedValue ' dimenzija filtera
            sfEnts.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
            sfEnts.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL" + BROJ_S), 1)
            Dim esSelFilter As SelectionFilter
            esSelFilter = New SelectionFilter(sfEnts)

            Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim selectionRes As PromptSelectionResult = ed.SelectAll(esSelFilter)

            ' Do nothing unless the user input is OK (not cancelled)
            If selectionRes.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionRes.Value

                kolekcija_VALjkova = New ObjectIdCollection(selectionSet.GetObjectIds()) ' get first circle

                For Each oid_KANAL As ObjectId In kolekcija_VALjkova

                    Dim ent_krug_podatak As Entity = acTrans.GetObject(oid_KANAL, OpenMode.ForRead)
                    Dim brojac_podatak As Integer = 0
                    Dim rb As ResultBuffer = ent_krug_podatak.GetXDataForApplication("ElneVo_KANAL" + BROJ_S)

                    ' As in the other method, this return skips the flag check and gives the value
                    ' in stored order.
                    If rb Is Nothing Then
                        acTrans.Dispose()
                        Return OIB_POSTOJECEG_KANALA
                    End If

                    Dim rbIter As ResultBufferEnumerator = rb.GetEnumerator()

                    While rbIter.MoveNext
                        Dim tv As TypedValue = rbIter.Current
                        If brojac_podatak = 1 Then
                            OIB_POSTOJECEG_KANALA = tv.Value.ToString()
                        End If

                        brojac_podatak = brojac_podatak + 1
                    End While

                Next
            End If
            ' Nothing was modified, so Commit only closes the read; the flag lookup below then
            ' opens its own transaction.
            acTrans.Commit()
            acTrans.Dispose()
        End Using

        ' The flag comes from "ElneVo_KANAL_POSTAVKE_" + BROJ_S and is only "1" or "0".
        flip_kanala = UTVRDIVANJE_FLIP_KANALA(BROJ_S)

        ' Flag "1" returns stored order; flag "0" goes to the reversal.
        If flip_kanala = "1" Then

            Return OIB_POSTOJECEG_KANALA

        Else

            Dim array_OIB As String() = OIB_POSTOJECEG_KANALA.Split(";"c)
            Dim text_za_slanje As String = ""
            ' This is the same reversal as in oibovi_postojeceg_kanala: "X;Y" gives "Y;X", and
            ' empty segments stay in their mirrored places.
            Dim iD As Integer = UBound(array_OIB)
            For I = 0 To UBound(array_OIB)
                If I = 0 Then
                    text_za_slanje = array_OIB(iD)
                Else
                    text_za_slanje = text_za_slanje + ";" + array_OIB(iD)
                End If
                If Not iD = 0 Then
                    iD = iD - 1
                End If
            Next
            Return text_za_slanje

        End If


    End Function
End Module
