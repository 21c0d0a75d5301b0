' Looks up a block reference in the active ZwCAD drawing by its extended data and returns part of
' that block's layer name. The function selects every block reference that carries data under
' "ElneVo" and under the application named by oib_ob. It copies each block's "ElneVo" items into
' fixed positional slots. It then rewrites decimal separators to match the current culture and
' compares two slots against the wanted values. The first block that passes the check decides the
' result. All state is local to the call, and the drawing is only read, inside one transaction on
' the active document.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports Application = ZwSoft.ZwCAD.ApplicationServices.Core.Application
Partial Module Module1_h
    ''' <summary>
    ''' Returns the number part of the layer name of the first "REVIZIJSKO OKNO" block whose first
    ''' data item equals oib_ob. Returns "0" when no block matches and "False" when a selected block
    ''' has no "ElneVo" data.
    ''' </summary>
    Public Function vrati_broj_lejera_ro(oib_ob As String) As String
        ' Each local below holds one "ElneVo" item by its position: l1 takes position 1, l2
        ' position 2, l3 position 3, LTIP position 4, l4 position 5, and so on up to LB7 at
        ' position 30. A slot keeps "0" when the buffer is shorter. Slots are not reset between
        ' blocks, so a shorter buffer on a later block keeps the values the earlier block left in
        ' the higher positions.
        Dim l1 As String = "0"
        Dim l2 As String = "0"
        Dim l3 As String = "0"
        Dim LTIP As String = "0"
        Dim l4 As String = "0"
        Dim l5 As String = "0"
        Dim l6 As String = "0"
        Dim l7 As String = "0"
        Dim l8 As String = "0"
        Dim l9 As String = "0"
        Dim l10 As String = "0"
        Dim LP0 As String = "0"
        Dim LP90 As String = "0"
        Dim LP0ks As String = "0"
        Dim LP90ks As String = "0"
        Dim LP03 As String = "0"
        Dim LP903 As String = "0"
        Dim LP0ks3 As String = "0"
        Dim LP90ks3 As String = "0"
        Dim Lp04 As String = "0"
        Dim Lp904 As String = "0"
        Dim Lp0ks4 As String = "0"
        Dim Lp90ks4 As String = "0"
        Dim LB1 As String = "0"
        Dim LB2 As String = "0"
        Dim LB3 As String = "0"
        Dim LB4 As String = "0"
        Dim LB5 As String = "0"
        Dim LB6 As String = "0"
        Dim LB7 As String = "0"


        ' An active document must be open. The transaction only opens objects for reading.
        Dim PP As Document = Application.DocumentManager.MdiActiveDocument
        Dim DB3 As Database = PP.Database
        Using MyTrans10 As Transaction = DB3.TransactionManager.StartTransaction

            Dim filteredObjIds As New ObjectIdCollection()
            ' values(2) declares three elements, indices 0 to 2, one for each filter condition set
            ' below.
            Dim values(2) As TypedValue
            ' SelectionFilter entries are combined with AND. Only block references that carry data
            ' under both "ElneVo" and an application named like oib_ob are selected.
            values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 0)
            ' "INSERT" is the DXF type name of block references, so other entity types never reach
            ' the loop.
            values.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 1)
            values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, oib_ob), 2)
            Dim sf As New SelectionFilter(values)
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ' SelectAll searches the whole drawing without prompting the user. When nothing
            ' matches, the status is not OK, the loop is skipped and the function ends with "0".
            Dim promptResult As PromptSelectionResult = ed.SelectAll(sf)
            If promptResult.Status = PromptStatus.OK Then
                Dim selSet As SelectionSet = promptResult.Value
                filteredObjIds = New ObjectIdCollection(selSet.GetObjectIds)
                ' Blocks are visited in selection-set order, and the first one that passes the
                ' final check wins.
                For Each ptr As Object In filteredObjIds
                    ' Objects are opened ForRead because nothing is changed.
                    Dim Line As Entity = MyTrans10.GetObject(ptr, OpenMode.ForRead)
                    If TypeOf Line Is BlockReference Then
                        Dim bin As BlockReference = Line
                        ' brojac is the position of the current xdata item, counted from 0 for
                        ' each block.
                        Dim brojac As Integer = 0
                        Dim xdata_Block As ResultBuffer = Line.GetXDataForApplication("ElneVo")

                        ' A block with no "ElneVo" data ends the whole search. It returns False,
                        ' which the String return type turns into "False", even if a later block
                        ' would match. The transaction is not committed.
                        If xdata_Block Is Nothing Then
                            MyTrans10.Dispose()
                            Return False
                        End If

                        Dim xdata_Block_Pok As ResultBufferEnumerator = xdata_Block.GetEnumerator()

                        ' Each MoveNext advances one item. The item at position 0 is never copied.
                        ' For example, a buffer of 4 items fills only l1, l2 and l3, and LTIP and
                        ' all later slots keep their earlier values.
                        Do While (xdata_Block_Pok.MoveNext())

                            Dim typed_Value As TypedValue = xdata_Block_Pok.Current

                            ' Exactly one of these tests matches a given position. Items past
                            ' position 30 only advance the counter and are ignored.
                            If brojac = 1 Then
                                l1 = typed_Value.Value.ToString
                            End If
                            If brojac = 2 Then
                                l2 = typed_Value.Value.ToString
                            End If
                            If brojac = 3 Then
                                l3 = typed_Value.Value.ToString
                            End If
                            If brojac = 4 Then
                                LTIP = typed_Value.Value.ToString
                            End If
                            If brojac = 5 Then
                                l4 = typed_Value.Value.ToString
                            End If
                            If brojac = 6 Then
                                l5 = typed_Value.Value.ToString
                            End If
                            If brojac = 7 Then
                                l6 = typed_Value.Value.ToString
                            End If
                            If brojac = 8 Then
                                l7 = typed_Value.Value.ToString
                            End If
                            If brojac = 9 Then
                                l8 = typed_Value.Value.ToString
                            End If
                            If brojac = 10 Then
                                l9 = typed_Value.Value.ToString
                            End If
                            If brojac = 11 Then
                                l10 = typed_Value.Value.ToString
                            End If
                            If brojac = 12 Then
                                LP0 = typed_Value.Value.ToString
                            End If
                            If brojac = 13 Then
                                LP90 = typed_Value.Value.ToString
                            End If
                            If brojac = 14 Then
                                LP0ks = typed_Value.Value.ToString
                            End If
                            If brojac = 15 Then
                                LP90ks = typed_Value.Value.ToString
                            End If

                            If brojac = 16 Then
                                LP03 = typed_Value.Value.ToString
                            End If
                            If brojac = 17 Then
                                LP903 = typed_Value.Value.ToString
                            End If
                            If brojac = 18 Then
                                LP0ks3 = typed_Value.Value.ToString
                            End If
                            If brojac = 19 Then
                                LP90ks3 = typed_Value.Value.ToString
                            End If

                            If brojac = 20 Then
                                Lp04 = typed_Value.Value.ToString
                            End If
                            If brojac = 21 Then
                                Lp904 = typed_Value.Value.ToString
                            End If
                            If brojac = 22 Then
                                Lp0ks4 = typed_Value.Value.ToString
                            End If
                            If brojac = 23 Then
                                Lp90ks4 = typed_Value.Value.ToString
                            End If

                            If brojac = 24 Then
                                LB1 = typed_Value.Value.ToString
                            End If
                            If brojac = 25 Then
                                LB2 = typed_Value.Value.ToString
                            End If
                            If brojac = 26 Then
                                LB3 = typed_Value.Value.ToString
                            End If
                            If brojac = 27 Then
                                LB4 = typed_Value.Value.ToString
                            End If
                            If brojac = 28 Then
                                LB5 = typed_Value.Value.ToString
                            End If
                            If brojac = 29 Then
                                LB6 = typed_Value.Value.ToString
                            End If
                            If brojac = 30 Then
                                LB7 = typed_Value.Value.ToString
                            End If


                            ' The counter is increased after the tests, so the first item read is
                            ' treated as position 0.
                            brojac = brojac + 1
                        Loop

                        ' u slucaju dokumenata iz ostalih razvojnih okruzenja, brojevi sa decimalnom tockom i brojevi sa decimalnim zarezom, moraju se zamjeniti,
                        ' kako bi svuda bili uniformni i operacije, kao i svo parsiranje ne bi bilo narušeno
                        Dim dd As Double = 0.6
                        ' dd.ToString uses the current culture, so it yields "0.6" or "0,6". The
                        ' second character is therefore the decimal separator that culture uses.
                        If Mid(dd.ToString, 2, 1) = "." Then

                            ' l1 is left out of both rewrites, so the identifier is compared with
                            ' oib_ob exactly as stored.
                            l2 = l2.Replace(",", ".")
                            l3 = l3.Replace(",", ".")
                            l4 = l4.Replace(",", ".")
                            l5 = l5.Replace(",", ".")
                            l6 = l6.Replace(",", ".")
                            l7 = l7.Replace(",", ".")
                            l8 = l8.Replace(",", ".")
                            l9 = l9.Replace(",", ".")
                            l10 = l10.Replace(",", ".")
                            LTIP = LTIP.Replace(",", ".")
                            LP0 = LP0.Replace(",", ".")
                            LP90 = LP90.Replace(",", ".")
                            LP0ks = LP0ks.Replace(",", ".")
                            LP90ks = LP90ks.Replace(",", ".")
                            LP03 = LP03.Replace(",", ".")
                            LP903 = LP903.Replace(",", ".")
                            LP0ks3 = LP0ks3.Replace(",", ".")
                            LP90ks3 = LP90ks3.Replace(",", ".")
                            Lp04 = Lp04.Replace(",", ".")
                            Lp904 = Lp904.Replace(",", ".")
                            Lp0ks4 = Lp0ks4.Replace(",", ".")
                            Lp90ks4 = Lp90ks4.Replace(",", ".")
                            LB1 = LB1.Replace(",", ".")
                            LB2 = LB2.Replace(",", ".")
                            LB3 = LB3.Replace(",", ".")
                            LB4 = LB4.Replace(",", ".")
                            LB5 = LB5.Replace(",", ".")
                            LB6 = LB6.Replace(",", ".")
                            LB7 = LB7.Replace(",", ".")

                        End If

                        ' In a comma culture, dots become commas. For example, a stored "12.5"
                        ' becomes "12,5". If a culture uses neither character, neither branch runs
                        ' and all values stay as read.
                        If Mid(dd.ToString, 2, 1) = "," Then
                            l2 = l2.Replace(".", ",")
                            l3 = l3.Replace(".", ",")
                            l4 = l4.Replace(".", ",")
                            l5 = l5.Replace(".", ",")
                            l6 = l6.Replace(".", ",")
                            l7 = l7.Replace(".", ",")
                            l8 = l8.Replace(".", ",")
                            l9 = l9.Replace(".", ",")
                            l10 = l10.Replace(".", ",")
                            LTIP = LTIP.Replace(".", ",")
                            LP0 = LP0.Replace(".", ",")
                            LP90 = LP90.Replace(".", ",")
                            LP0ks = LP0ks.Replace(".", ",")
                            LP90ks = LP90ks.Replace(".", ",")
                            LP03 = LP03.Replace(".", ",")
                            LP903 = LP903.Replace(".", ",")
                            LP0ks3 = LP0ks3.Replace(".", ",")
                            LP90ks3 = LP90ks3.Replace(".", ",")
                            Lp04 = Lp04.Replace(".", ",")
                            Lp904 = Lp904.Replace(".", ",")
                            Lp0ks4 = Lp0ks4.Replace(".", ",")
                            Lp90ks4 = Lp90ks4.Replace(".", ",")
                            LB1 = LB1.Replace(".", ",")
                            LB2 = LB2.Replace(".", ",")
                            LB3 = LB3.Replace(".", ",")
                            LB4 = LB4.Replace(".", ",")
                            LB5 = LB5.Replace(".", ",")
                            LB6 = LB6.Replace(".", ",")
                            LB7 = LB7.Replace(".", ",")
                        End If


                        'ovo je gornja kontrola da bi se oslabio sav ostatak koda
                        If l2 = "REVIZIJSKO OKNO" And oib_ob = l1 Then

                            ' Drops the first 10 characters of the layer name. For example, a
                            ' 13-character layer name returns its last 3 characters, and a name of
                            ' exactly 10 characters returns "". A name shorter than 10 characters
                            ' gives Right a negative length, and Right then raises an
                            ' ArgumentException.
                            Dim bro_blok_full As String = Right(bin.Layer, bin.Layer.Length - 10)


                            ' Returning here leaves the Using block, which disposes the
                            ' transaction without committing it. Only the first matching block's
                            ' layer text is returned.
                            Return bro_blok_full

                        End If

                    End If
                Next
            End If


            ' This is reached only when no selected block passed the check. The commit ends a
            ' transaction in which nothing was modified.
            MyTrans10.Commit()
            MyTrans10.Dispose()
        End Using

        ' "0" covers both an empty selection and a selection in which no block matched.
        Return "0"

    End Function

End Module
