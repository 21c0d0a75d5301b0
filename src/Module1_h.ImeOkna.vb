' Searches the active drawing for a block insert that carries ElneVo xdata and whose stored object
' type is "REVIZIJSKO OKNO" and whose first stored value equals oib_ob. For the first such block
' it appends the insertion point to the shared LISTA_TOCAKA_OKNA list and returns that block's
' fifth stored value, with its decimal separator switched to the current culture's. The search
' reads the drawing in one transaction. The transaction is committed only when no block matches.
' The whole lookup lives in one function, so the only state it leaves behind is the point added to
' LISTA_TOCAKA_OKNA.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.EditorInput
Partial Module Module1_h





    ''' <summary>
    ''' Returns Object: the fifth stored value (after the app name) of the first matching block, "0"
    ''' when no block matches, or False as soon as a selected block has no ElneVo xdata. Callers
    ''' must handle all three.
    ''' </summary>
    Function SAZNAJ_IME_RO_A(ByVal oib_ob As String, ByVal broj_s As String)

        ' Works on whichever drawing is active when called, so the result depends on which
        ' document has focus, not on any drawing passed in.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Every path out of this block leaves through the Using, so the transaction is disposed
        ' even on the early Return statements below; only the no-match path reaches Commit.
        Using trx As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim ids As ObjectIdCollection = New ObjectIdCollection()

            ' Keeps only block inserts that carry xdata under both the ElneVo app name and the
            ' app name passed in oib_ob.
            Dim arrFilterType(2) As TypedValue
            ' arrFilterType(2) declares three slots, indexes 0 to 2, and each is filled exactly
            ' once here; adding a fourth filter entry needs the array bound raised to 3.
            arrFilterType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 0) ' XDATA
            arrFilterType.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 1)
            arrFilterType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, oib_ob), 2)
            Dim sfType As SelectionFilter = New SelectionFilter(arrFilterType)
            Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim acSSPrompt As PromptSelectionResult
            ' SelectAll scans the whole drawing without prompting the user; when nothing passes
            ' the filter the status is not OK, the loop is skipped and the function falls through
            ' to return "0".
            acSSPrompt = ed.SelectAll(sfType)


            If acSSPrompt.Status = PromptStatus.OK Then

                Dim oSS As SelectionSet = acSSPrompt.Value
                ' The ids keep the selection set's order, and the loop returns at the first match,
                ' so when several blocks qualify only the first one in that order is reported and
                ' added to the point list.
                ids = New ObjectIdCollection(oSS.GetObjectIds())

                For Each oId As ObjectId In ids
                    ' Every field starts as "0" for each block, so a block with a shorter xdata
                    ' list leaves the missing fields at "0".
                    Dim OIB_OBJEKTA As String = "0"
                    Dim VRSTA_OBJEKTA As String = "0"
                    Dim OZNAKA_STANARA As String = "0"
                    Dim IME_PREZIME_STANARA As String = "0"
                    Dim IME_RO_A As String = "0"
                    Dim OIB_STANARA As String = "0"
                    Dim OZNAKA_STANA As String = "0"
                    Dim POVRSINA_STANA_M2 As String = "0"
                    Dim BROJ_IME_SKLOPA As String = "0"
                    Dim POVRSINA_REALNA_VANJSKIH_ZIDOVA_NIJE_KONACNO As String = "0"
                    Dim POVRSINA_REALNA_ZZ_NIJE_KONACNO As String = "0"
                    Dim POVRSINA_USREDNJENA_VANJSKIH_ZIDOVA As String = "0"
                    Dim POVRSINA_ODREDENA_PO_OBODU_VANJSKIH_ZIDOVA As String = "0"
                    Dim DULJINA_VANJSKOG_OBODA_ZGRADE_NIJE_KONACNO As String = "0"
                    Dim DULJINA_ZGRADE_NIJE_KONACNO As String = "0"
                    Dim DULJINA_ZZ_NIJE_KONACNO As String = "0"
                    Dim DULJINA_NEK_ZZ_NIJE_KONACNO As String = "0"
                    Dim BRUTO_POVRSINA_VANJSKIH_ZIDOVA_USREDNJENA_M2 As String = "0"
                    Dim BRUTO_POVRSINA_VANJSKIH_ZIDOVA_RE_PODATAK As String = "0"
                    Dim NETO_POVRSINA_PREMA_NORMATIVU_M2 As String = "0"
                    Dim ULAZNI_PODATAK_ZA_POVRSINU_M2 As String = "0"
                    Dim ULAZNI_PODATAK_ERROR_TRAZI_KONACNI_PODATAK As String = "0"
                    Dim NAPOMENA As String = "0"
                    Dim PODATAK_24 As String = "0"
                    Dim PODATAK_25 As String = "0"
                    Dim PODATAK_26 As String = "0"
                    Dim PODATAK_27 As String = "0"
                    Dim PODATAK_28 As String = "0"
                    Dim PODATAK_29 As String = "0"
                    Dim PODATAK_30 As String = "0"
                    Dim ent As Entity
                    ' Opened ForRead only; nothing in the drawing is modified, and the transaction
                    ' exists just to read entities and their xdata.
                    ent = trx.GetObject(oId, OpenMode.ForRead)
                    ' The filter already restricts to INSERT entities, so non-block entities
                    ' should not reach here; if one did, it is skipped silently and the search
                    ' continues.
                    If TypeOf (ent) Is BlockReference Then
                        Dim br As BlockReference = ent
                        ' Position 0 of the xdata list is the ElneVo app name entry itself, so b =
                        ' 1..30 map to the thirty stored values. For example, xdata [ElneVo,
                        ' "12345", "REVIZIJSKO OKNO", "A", "B", "RO-1"] gives OIB_OBJEKTA =
                        ' "12345", VRSTA_OBJEKTA = "REVIZIJSKO OKNO" and IME_RO_A = "RO-1". Items
                        ' past position 30 are read but not stored.
                        Dim b As Integer = 0 'broj koji koristim inkrementiram za brojac
                        ' Only the ElneVo part of the xdata is returned here; the xdata under
                        ' oib_ob that the filter also required is never read by this method.
                        Dim rb As ResultBuffer = ent.GetXDataForApplication("ElneVo")
                        ' A block without ElneVo xdata ends the whole search with False, and the
                        ' remaining blocks are never checked. Disposing rolls back the transaction
                        ' instead of committing it.
                        If rb Is Nothing Then
                            trx.Dispose()
                            Return False
                        End If
                        Dim re As ResultBufferEnumerator = rb.GetEnumerator
                        While re.MoveNext
                            Dim tvc As TypedValue = re.Current

                            ' ToString converts each stored value with the current culture, so a
                            ' stored real such as 1.5 becomes "1,5" under a comma culture even
                            ' before the separator swap below.
                            If b = 1 Then OIB_OBJEKTA = tvc.Value.ToString
                            If b = 2 Then VRSTA_OBJEKTA = tvc.Value.ToString
                            If b = 3 Then OZNAKA_STANARA = tvc.Value.ToString
                            If b = 4 Then IME_PREZIME_STANARA = tvc.Value.ToString
                            If b = 5 Then IME_RO_A = tvc.Value.ToString
                            If b = 6 Then OIB_STANARA = tvc.Value.ToString
                            If b = 7 Then OZNAKA_STANA = tvc.Value.ToString
                            If b = 8 Then POVRSINA_STANA_M2 = tvc.Value.ToString
                            If b = 9 Then BROJ_IME_SKLOPA = tvc.Value.ToString
                            If b = 10 Then POVRSINA_REALNA_VANJSKIH_ZIDOVA_NIJE_KONACNO = tvc.Value.ToString
                            If b = 11 Then POVRSINA_REALNA_ZZ_NIJE_KONACNO = tvc.Value.ToString
                            If b = 12 Then POVRSINA_USREDNJENA_VANJSKIH_ZIDOVA = tvc.Value.ToString
                            If b = 13 Then POVRSINA_ODREDENA_PO_OBODU_VANJSKIH_ZIDOVA = tvc.Value.ToString
                            If b = 14 Then DULJINA_VANJSKOG_OBODA_ZGRADE_NIJE_KONACNO = tvc.Value.ToString
                            If b = 15 Then DULJINA_ZGRADE_NIJE_KONACNO = tvc.Value.ToString
                            If b = 16 Then DULJINA_ZZ_NIJE_KONACNO = tvc.Value.ToString
                            If b = 17 Then DULJINA_NEK_ZZ_NIJE_KONACNO = tvc.Value.ToString
                            If b = 18 Then BRUTO_POVRSINA_VANJSKIH_ZIDOVA_USREDNJENA_M2 = tvc.Value.ToString
                            If b = 19 Then BRUTO_POVRSINA_VANJSKIH_ZIDOVA_RE_PODATAK = tvc.Value.ToString
                            If b = 20 Then NETO_POVRSINA_PREMA_NORMATIVU_M2 = tvc.Value.ToString
                            If b = 21 Then ULAZNI_PODATAK_ZA_POVRSINU_M2 = tvc.Value.ToString
                            If b = 22 Then ULAZNI_PODATAK_ERROR_TRAZI_KONACNI_PODATAK = tvc.Value.ToString
                            If b = 23 Then NAPOMENA = tvc.Value.ToString
                            If b = 24 Then PODATAK_24 = tvc.Value.ToString
                            If b = 25 Then PODATAK_25 = tvc.Value.ToString
                            If b = 26 Then PODATAK_26 = tvc.Value.ToString
                            If b = 27 Then PODATAK_27 = tvc.Value.ToString
                            If b = 28 Then PODATAK_28 = tvc.Value.ToString
                            If b = 29 Then PODATAK_29 = tvc.Value.ToString
                            If b = 30 Then PODATAK_30 = tvc.Value.ToString

                            b = b + 1 'inkrement brojaca
                        End While

                        ' X only probes the culture: 0.6.ToString gives "0.6" or "0,6", and Mid(…,
                        ' 2, 1) takes its second character, which is the decimal separator. If it
                        ' is neither "." nor ",", both swap blocks are skipped and the values stay
                        ' as read.
                        Dim X As Double = 0.6
                        ' Each value from position 2 onward is rewritten to use the current
                        ' culture's decimal separator. OIB_OBJEKTA is left as stored, so
                        ' the comparison with oib_ob below uses the raw text.
                        If Mid(X.ToString, 2, 1) = "." Then
                            ' Every comma in the value becomes a point, text fields included, so a
                            ' stored name "A,B" is returned as "A.B" under a point culture.
                            VRSTA_OBJEKTA = VRSTA_OBJEKTA.Replace(",", ".")
                            OZNAKA_STANARA = OZNAKA_STANARA.Replace(",", ".")
                            IME_PREZIME_STANARA = IME_PREZIME_STANARA.Replace(",", ".")
                            IME_RO_A = IME_RO_A.Replace(",", ".")
                            OIB_STANARA = OIB_STANARA.Replace(",", ".")
                            OZNAKA_STANA = OZNAKA_STANA.Replace(",", ".")
                            POVRSINA_STANA_M2 = POVRSINA_STANA_M2.Replace(",", ".")
                            BROJ_IME_SKLOPA = BROJ_IME_SKLOPA.Replace(",", ".")
                            POVRSINA_REALNA_VANJSKIH_ZIDOVA_NIJE_KONACNO = POVRSINA_REALNA_VANJSKIH_ZIDOVA_NIJE_KONACNO.Replace(",", ".")
                            POVRSINA_REALNA_ZZ_NIJE_KONACNO = POVRSINA_REALNA_ZZ_NIJE_KONACNO.Replace(",", ".")
                            POVRSINA_USREDNJENA_VANJSKIH_ZIDOVA = POVRSINA_USREDNJENA_VANJSKIH_ZIDOVA.Replace(",", ".")
                            POVRSINA_ODREDENA_PO_OBODU_VANJSKIH_ZIDOVA = POVRSINA_ODREDENA_PO_OBODU_VANJSKIH_ZIDOVA.Replace(",", ".")
                            DULJINA_VANJSKOG_OBODA_ZGRADE_NIJE_KONACNO = DULJINA_VANJSKOG_OBODA_ZGRADE_NIJE_KONACNO.Replace(",", ".")
                            DULJINA_ZGRADE_NIJE_KONACNO = DULJINA_ZGRADE_NIJE_KONACNO.Replace(",", ".")
                            DULJINA_ZZ_NIJE_KONACNO = DULJINA_ZZ_NIJE_KONACNO.Replace(",", ".")
                            DULJINA_NEK_ZZ_NIJE_KONACNO = DULJINA_NEK_ZZ_NIJE_KONACNO.Replace(",", ".")
                            BRUTO_POVRSINA_VANJSKIH_ZIDOVA_USREDNJENA_M2 = BRUTO_POVRSINA_VANJSKIH_ZIDOVA_USREDNJENA_M2.Replace(",", ".")
                            BRUTO_POVRSINA_VANJSKIH_ZIDOVA_RE_PODATAK = BRUTO_POVRSINA_VANJSKIH_ZIDOVA_RE_PODATAK.Replace(",", ".")
                            NETO_POVRSINA_PREMA_NORMATIVU_M2 = NETO_POVRSINA_PREMA_NORMATIVU_M2.Replace(",", ".")
                            ULAZNI_PODATAK_ZA_POVRSINU_M2 = ULAZNI_PODATAK_ZA_POVRSINU_M2.Replace(",", ".")
                            ULAZNI_PODATAK_ERROR_TRAZI_KONACNI_PODATAK = ULAZNI_PODATAK_ERROR_TRAZI_KONACNI_PODATAK.Replace(",", ".")
                            NAPOMENA = NAPOMENA.Replace(",", ".")
                            PODATAK_24 = PODATAK_24.Replace(",", ".")
                            PODATAK_25 = PODATAK_25.Replace(",", ".")
                            PODATAK_26 = PODATAK_26.Replace(",", ".")
                            PODATAK_27 = PODATAK_27.Replace(",", ".")
                            PODATAK_28 = PODATAK_28.Replace(",", ".")
                            PODATAK_29 = PODATAK_29.Replace(",", ".")
                            PODATAK_30 = PODATAK_30.Replace(",", ".")
                        End If
                        ' This branch and the one above exclude each other, since the probe
                        ' character cannot be both, so each value is converted at most once.
                        If Mid(X.ToString, 2, 1) = "," Then
                            VRSTA_OBJEKTA = VRSTA_OBJEKTA.Replace(".", ",")
                            OZNAKA_STANARA = OZNAKA_STANARA.Replace(".", ",")
                            IME_PREZIME_STANARA = IME_PREZIME_STANARA.Replace(".", ",")
                            IME_RO_A = IME_RO_A.Replace(".", ",")
                            OIB_STANARA = OIB_STANARA.Replace(".", ",")
                            OZNAKA_STANA = OZNAKA_STANA.Replace(".", ",")
                            POVRSINA_STANA_M2 = POVRSINA_STANA_M2.Replace(".", ",")
                            BROJ_IME_SKLOPA = BROJ_IME_SKLOPA.Replace(".", ",")
                            POVRSINA_REALNA_VANJSKIH_ZIDOVA_NIJE_KONACNO = POVRSINA_REALNA_VANJSKIH_ZIDOVA_NIJE_KONACNO.Replace(".", ",")
                            POVRSINA_REALNA_ZZ_NIJE_KONACNO = POVRSINA_REALNA_ZZ_NIJE_KONACNO.Replace(".", ",")
                            POVRSINA_USREDNJENA_VANJSKIH_ZIDOVA = POVRSINA_USREDNJENA_VANJSKIH_ZIDOVA.Replace(".", ",")
                            POVRSINA_ODREDENA_PO_OBODU_VANJSKIH_ZIDOVA = POVRSINA_ODREDENA_PO_OBODU_VANJSKIH_ZIDOVA.Replace(".", ",")
                            DULJINA_VANJSKOG_OBODA_ZGRADE_NIJE_KONACNO = DULJINA_VANJSKOG_OBODA_ZGRADE_NIJE_KONACNO.Replace(".", ",")
                            DULJINA_ZGRADE_NIJE_KONACNO = DULJINA_ZGRADE_NIJE_KONACNO.Replace(".", ",")
                            DULJINA_ZZ_NIJE_KONACNO = DULJINA_ZZ_NIJE_KONACNO.Replace(".", ",")
                            DULJINA_NEK_ZZ_NIJE_KONACNO = DULJINA_NEK_ZZ_NIJE_KONACNO.Replace(".", ",")
                            BRUTO_POVRSINA_VANJSKIH_ZIDOVA_USREDNJENA_M2 = BRUTO_POVRSINA_VANJSKIH_ZIDOVA_USREDNJENA_M2.Replace(".", ",")
                            BRUTO_POVRSINA_VANJSKIH_ZIDOVA_RE_PODATAK = BRUTO_POVRSINA_VANJSKIH_ZIDOVA_RE_PODATAK.Replace(".", ",")
                            NETO_POVRSINA_PREMA_NORMATIVU_M2 = NETO_POVRSINA_PREMA_NORMATIVU_M2.Replace(".", ",")
                            ULAZNI_PODATAK_ZA_POVRSINU_M2 = ULAZNI_PODATAK_ZA_POVRSINU_M2.Replace(".", ",")
                            ULAZNI_PODATAK_ERROR_TRAZI_KONACNI_PODATAK = ULAZNI_PODATAK_ERROR_TRAZI_KONACNI_PODATAK.Replace(".", ",")
                            NAPOMENA = NAPOMENA.Replace(".", ",")
                            PODATAK_24 = PODATAK_24.Replace(".", ",")
                            PODATAK_25 = PODATAK_25.Replace(".", ",")
                            PODATAK_26 = PODATAK_26.Replace(".", ",")
                            PODATAK_27 = PODATAK_27.Replace(".", ",")
                            PODATAK_28 = PODATAK_28.Replace(".", ",")
                            PODATAK_29 = PODATAK_29.Replace(".", ",")
                            PODATAK_30 = PODATAK_30.Replace(".", ",")
                        End If

                        ' VRSTA_OBJEKTA is compared after the separator swap, while oib_ob is
                        ' compared against OIB_OBJEKTA as it was read from the xdata. A block that
                        ' fails either test does not stop the search; the loop moves on to the
                        ' next id.
                        If VRSTA_OBJEKTA = "REVIZIJSKO OKNO" And oib_ob = OIB_OBJEKTA Then
                            ' The point is added on every successful call, so calling this twice
                            ' for the same oib_ob leaves two equal entries in LISTA_TOCAKA_OKNA.
                            LISTA_TOCAKA_OKNA.Add(br.Position)

                            ' Leaving from inside the Using disposes the transaction without
                            ' Commit. Nothing was written, so the drawing is unchanged. The
                            ' returned IME_RO_A is "0" when the block's xdata stops before
                            ' position 5.
                            Return IME_RO_A

                        End If
                    End If
                Next
            End If
            ' Reached only when no block matched or the selection returned nothing. The commit
            ' ends the read-only transaction normally before the function returns "0".
            trx.Commit()
            trx.Dispose()
        End Using
        ' The string "0" means no matching block was found. It is indistinguishable from a
        ' matching block whose fifth stored value is itself "0".
        Return "0"
    End Function

End Module
