' Holds shared module-level state and one routine that updates pipe lines and their diameter
' labels after a pipe's diameter or wall thickness changes. The routine makes two passes over the
' active drawing, each in its own committed transaction. The first pass finds lines on the given
' layer that carry extended data registered under the layer name plus "_P". For lines whose record
' matches the given pipe identifier, it moves them vertically by the change in size and rewrites
' their record. The second pass relabels the matching diameter text. The fields are plain globals
' shared by every caller. Option Strict Off is what lets the routine assign an Entity straight to
' Line or DBText and return an untyped value.
Option Strict Off
Option Explicit On


Imports System.Math
Imports System.Windows
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime


Partial Module Module1_h

    Public screen_device As String
    Public Lista_Prijevod_Hidraulika As New List(Of String)

    Public ODNOS_Q As New List(Of Double)
    Public ODNOS_V As New List(Of Double)
    Public ODNOS_H As New List(Of Double)

    ''' <summary>
    ''' Both form instances are created with the module and reused, so anything left on them
    ''' persists between uses.
    ''' </summary>
    Public frm_HP As New Form_pos
    Public frm_H As New Form_h1

    Public VRSTA_PRORACUNA_OBORINSKA As String = "RACIONALNA_METODA"
    Public lokacija_prijevoda As String
    Public GLOBAL_DEB_STJENKE_F2 As String
    Public MINIMALNI_PROFIL_CIJEVI_POCETNI As Double
    Public GLOBAL_DEBLJINA_STJENKE As String
    Public MINIMALNI_PROFIL_CIJEVI As Double
    Public ISPUNJENOST_PROFILA As Double
    Public KORISITI_AUTOMATSKO_DIMENZIONIRANJE As Integer
    Public gornja_granica As Integer
    Public tip_proracuna As Integer
    Public VRATI_TOCKU_ISKOPA As Point3d
    Public IDENTIFIKATOR_ISKOP As Integer
    Public broj_zaglavlja_PUBLIC As Integer
    Public PROMJENA_CELIJE As Integer

    Public GLOBAL_MATERIJAL_CIJEVI_C As String
    Public GLOBAL_DN As String
    Public GLOBAL_PAD_CIJEVI As String
    Public GLOBAL_PODACI_PRORACUNA As String
    Public GLOBAL_DULJINA_CIJEVI As String
    Public GLOBAL_NAZIV_OKNA As String
    Public GLOBAL_OIB_CIJEVI As String
    Public Lista_Oib_cijevi_f2 As New List(Of String)
    Public GLOBAL_DN_ID_CIJEVI As String

    Public Lista_ID_OD_cijevi_f2 As New List(Of String)
    Public Lista_MAT_cijevi_f2 As New List(Of String)
    Public Lista_debljina_stjenke_f2 As New List(Of String)

    Public nod_root1 As New List(Of String)
    Public NOD_ime As New List(Of String)
    Public NOD_STRING As New List(Of String)
    Public NOD_ROOT As New List(Of String)
    Public NOD_LEVEL As New List(Of String)
    Public OIBOVI_CIJEVI_1 As New List(Of String)

    Public NOD_str As String
    Public H_INTENZITET_OB As Double
    Public H_HRAPAVOST As Double
    Public H_N As Double
    Public H_min_brzina As Double
    Public H_max_brzina As Double
    Public BR_PON As Integer

    Public LISTA_BROJEVA As New List(Of String)
    Public LISTA_IMENA As New List(Of String)
    Public LISTA_TIPA As New List(Of String)
    Public LISTA_IMENA_OKNA As New List(Of String)
    Public LISTA_IMENA_OKNA_IMENA As New List(Of String)
    Public LISTA_TOCAKA_OKNA As New List(Of Point3d)
    Public ZOOM1, ZOOM2 As Point3d
    ''' <summary>
    ''' Fixed angles in radians: kut270 is 3π/2, kut180 is π, kut90 is π/2, kut225 is 5π/4 and
    ''' kut315 is 7π/4. kut45, kut360 and kut135 are computed from them, so they carry the same
    ''' ten-digit rounding as the literals.
    ''' </summary>
    Public kut270 As Double = 4.7123889804
    Public kut180 As Double = 3.1415926536
    Public kut90 As Double = 1.5707963268
    Public kut0 As Double = 0
    Public kut45 As Double = kut90 / 2
    Public kut360 As Double = kut180 * 2
    Public kut225 As Double = 3.926990817
    Public kut135 As Double = kut90 + kut45

    Public kut315 As Double = 5.4977871438
    ''' <summary>
    ''' Win32 SetFocus gives keyboard focus to the window with the given handle and returns the
    ''' handle that had focus before.
    ''' </summary>
    Declare Auto Function SetFocus Lib "user32.dll" Alias "SetFocus" (ByVal hWnd As IntPtr) As IntPtr

    ''' <summary>
    ''' OIB_C is matched against entry 1 of each record, and LEJER_C is both the layer filter and
    ''' the prefix of the application name. DN_CIJEVI is the new diameter as text, DN_ID says
    ''' whether it is an inner ("ID") or outer ("OD") size, and DEB_ST is the new wall thickness.
    ''' Every path returns False, so the result can't signal success.
    ''' </summary>
    Function PROMJENA_DIMENZIJE_CIJEVI_U_UZDUZNOM_PRESJEKU(ByVal OIB_C As String, ByVal LEJER_C As String, ByVal DN_CIJEVI As String, ByVal DN_ID As String, ByVal DEB_ST As String)

        ' These start at "0" so a short record still parses. They are declared outside the loops,
        ' so a record missing an entry keeps the value read from the previous entity.
        Dim ID_C As String = "0"
        Dim OZNAKA_C As String = "0"
        Dim DN_STARI_C As String = "0"
        Dim ID_OD_STARI_C As String = "0"
        Dim DEB_ST_STARI_C As String = "0"
        Dim DN_C As String = "0"

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acObjIdColl As New ObjectIdCollection

            ' Three filter conditions: the entity has extended data under LEJER_C & "_P", lies on
            ' layer LEJER_C, and is a LINE.
            Dim acTypValAr(2) As TypedValue

            acTypValAr.SetValue(New TypedValue(1001, LEJER_C + "_P"), 0)
            acTypValAr.SetValue(New TypedValue(DxfCode.LayerName, LEJER_C), 1)
            acTypValAr.SetValue(New TypedValue(DxfCode.Start, "LINE"), 2)

            Dim acSelFtr As SelectionFilter = New SelectionFilter(acTypValAr)

            Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim acSSPrompt As PromptSelectionResult = ed.SelectAll(acSelFtr)

            If acSSPrompt.Status = PromptStatus.OK Then

                Dim acSSet As SelectionSet = acSSPrompt.Value

                acObjIdColl = New ObjectIdCollection(acSSet.GetObjectIds())

                For Each objId As ObjectId In acObjIdColl

                    ' Opened for write because matching lines are moved and their extended data
                    ' replaced in place.
                    Dim acEnt As Entity = acTrans.GetObject(objId, OpenMode.ForWrite)
                    If TypeOf acEnt Is Line Then

                        Dim acLinija As Line = acEnt

                        Dim i As Integer = 0
                        Dim acRb1 As ResultBuffer = acEnt.GetXDataForApplication(LEJER_C + "_P")

                        ' The filter already requires this record, but if it were absent the
                        ' function would return here. Disposing the uncommitted transaction
                        ' discards every change made so far in this pass, and the text pass never
                        ' runs.
                        If acRb1 Is Nothing Then
                            acTrans.Dispose()
                            Return False
                        End If

                        ' Record layout: entry 0 is the application name, 1 the pipe id, 2 the
                        ' role tag, 3 the stored diameter, 4 its ID/OD flag, 5 the stored wall
                        ' thickness and 6 a value that is written back unchanged.
                        For Each acXd As TypedValue In acRb1

                            If i = 1 Then
                                ID_C = acXd.Value.ToString
                            End If
                            If i = 2 Then
                                OZNAKA_C = acXd.Value.ToString
                            End If
                            If i = 3 Then
                                DN_STARI_C = acXd.Value.ToString
                            End If
                            If i = 4 Then
                                ID_OD_STARI_C = acXd.Value.ToString
                            End If
                            If i = 5 Then
                                DEB_ST_STARI_C = acXd.Value.ToString
                            End If
                            If i = 6 Then
                                DN_C = acXd.Value.ToString
                            End If
                            i = i + 1
                        Next

                        ' Formatting 0.6 under the current culture gives "0.6" or "0,6", so the
                        ' second character is the decimal separator. Stored numbers are rewritten
                        ' to that separator so CDbl parses them either way. The id and tag are
                        ' rewritten too, so OIB_C is compared against the converted id.
                        Dim decimal_provjera As Double = 0.6
                        If Mid(decimal_provjera.ToString, 2, 1) = "." Then
                            ID_C = ID_C.Replace(",", ".")
                            OZNAKA_C = OZNAKA_C.Replace(",", ".")

                            DN_STARI_C = DN_STARI_C.Replace(",", ".")
                            ID_OD_STARI_C = ID_OD_STARI_C.Replace(",", ".")
                            DEB_ST_STARI_C = DEB_ST_STARI_C.Replace(",", ".")
                            DN_C = DN_C.Replace(",", ".")
                        End If

                        If Mid(decimal_provjera.ToString, 2, 1) = "," Then
                            ID_C = ID_C.Replace(".", ",")
                            OZNAKA_C = OZNAKA_C.Replace(".", ",")

                            DN_STARI_C = DN_STARI_C.Replace(".", ",")
                            ID_OD_STARI_C = ID_OD_STARI_C.Replace(".", ",")
                            DEB_ST_STARI_C = DEB_ST_STARI_C.Replace(".", ",")
                            DN_C = DN_C.Replace(".", ",")
                        End If

                        'IF HOODA

                        If ID_C = OIB_C And OZNAKA_C = "GLC" Then

                            ' A record without a valid flag is treated as an inner size with zero
                            ' wall, so its stored diameter is used unchanged.
                            If ID_OD_STARI_C = "ID" Or ID_OD_STARI_C = "OD" Then
                            Else
                                ID_OD_STARI_C = "ID"
                                DEB_ST_STARI_C = "0"
                            End If

                            ' For "GLC", inner diameters are compared, and an outer size loses two
                            ' walls. Example: stored 300 "ID", new 400 "OD" with wall 20 gives 400
                            ' − 40 = 360 against 300, a difference of 60, so the line rises 0.06.
                            Dim DN_CIJEVI_UX As Double = CDbl(DN_CIJEVI)
                            Dim DN_ID_UX As Double = CDbl(DN_STARI_C)

                            'IF DN ID
                            If ID_OD_STARI_C = "ID" Then
                                DN_ID_UX = CDbl(DN_STARI_C)
                            End If
                            If DN_ID = "ID" Then
                                DN_CIJEVI_UX = CDbl(DN_CIJEVI)
                            End If

                            'IF DN OD
                            If ID_OD_STARI_C = "OD" Then
                                DN_ID_UX = CDbl(DN_STARI_C) - (CDbl(DEB_ST_STARI_C) * 2)
                            End If
                            If DN_ID = "OD" Then
                                DN_CIJEVI_UX = CDbl(DN_CIJEVI) - (CDbl(DEB_ST) * 2)
                            End If

                            Dim PROMJENA_DEBLJINE_CIJEVI As Double = DN_CIJEVI_UX - DN_ID_UX

                            If Not PROMJENA_DEBLJINE_CIJEVI = 0 Then
                                ' Sizes are scaled by 0.001 into drawing units. The zero test only
                                ' skips a multiplication that would give zero anyway.
                                PROMJENA_DEBLJINE_CIJEVI = PROMJENA_DEBLJINE_CIJEVI * 0.001
                            End If

                            ' Both ends shift by the same amount, so the line keeps its length and
                            ' slope. Z is forced to 0.
                            acLinija.StartPoint = New Point3d(acLinija.StartPoint.X, acLinija.StartPoint.Y + PROMJENA_DEBLJINE_CIJEVI, 0)
                            acLinija.EndPoint = New Point3d(acLinija.EndPoint.X, acLinija.EndPoint.Y + PROMJENA_DEBLJINE_CIJEVI, 0)

                            ' The replacement record keeps the same layout, but entries 3 to 5 now
                            ' hold the new size. A later call therefore measures its change from
                            ' these values, not from the original ones.
                            Dim acTypValArP(6) As TypedValue

                            acTypValArP.SetValue(New TypedValue(1001, LEJER_C + "_P"), 0)
                            acTypValArP.SetValue(New TypedValue(1000, ID_C), 1)
                            acTypValArP.SetValue(New TypedValue(1000, OZNAKA_C), 2)

                            acTypValArP.SetValue(New TypedValue(1000, DN_CIJEVI), 3)
                            acTypValArP.SetValue(New TypedValue(1000, DN_ID), 4)
                            acTypValArP.SetValue(New TypedValue(1000, DEB_ST), 5)

                            acTypValArP.SetValue(New TypedValue(1000, DN_C), 6)

                            Dim rb2 As New ResultBuffer(acTypValArP)
                            acLinija.XData = rb2

                        End If

                        'IF Mala TNP CIJEVI
                        If ID_C = OIB_C And OZNAKA_C = "GLC1" Then

                            If ID_OD_STARI_C = "ID" Or ID_OD_STARI_C = "OD" Then
                            Else
                                ID_OD_STARI_C = "ID"
                                DEB_ST_STARI_C = "0"
                            End If

                            ' For "GLC1" one wall counts instead of two: an inner size adds a wall
                            ' and an outer size subtracts one. Example: stored 300 "ID" with wall
                            ' 10 gives 310, new 400 "OD" with wall 20 gives 380, so the line rises
                            ' 0.07.
                            Dim DN_CIJEVI_UX As Double = CDbl(DN_CIJEVI)
                            Dim DN_ID_UX As Double = CDbl(DN_STARI_C)

                            'IF DN ID
                            If ID_OD_STARI_C = "ID" Then
                                DN_ID_UX = CDbl(DN_STARI_C) + CDbl(DEB_ST_STARI_C)
                            End If
                            If DN_ID = "ID" Then
                                DN_CIJEVI_UX = CDbl(DN_CIJEVI) + CDbl(DEB_ST)
                            End If

                            'IF DN OD
                            If ID_OD_STARI_C = "OD" Then
                                DN_ID_UX = CDbl(DN_STARI_C) - CDbl(DEB_ST_STARI_C)
                            End If
                            If DN_ID = "OD" Then
                                DN_CIJEVI_UX = CDbl(DN_CIJEVI) - CDbl(DEB_ST)
                            End If

                            ' A positive difference moves the line up, a negative one moves it
                            ' down.
                            Dim PROMJENA_DEBLJINE_CIJEVI As Double = DN_CIJEVI_UX - DN_ID_UX

                            If Not PROMJENA_DEBLJINE_CIJEVI = 0 Then
                                PROMJENA_DEBLJINE_CIJEVI = PROMJENA_DEBLJINE_CIJEVI * 0.001
                            End If

                            acLinija.StartPoint = New Point3d(acLinija.StartPoint.X, acLinija.StartPoint.Y + PROMJENA_DEBLJINE_CIJEVI, 0)

                            acLinija.EndPoint = New Point3d(acLinija.EndPoint.X, acLinija.EndPoint.Y + PROMJENA_DEBLJINE_CIJEVI, 0)

                            Dim acTypValArP(6) As TypedValue

                            acTypValArP.SetValue(New TypedValue(1001, LEJER_C + "_P"), 0)
                            acTypValArP.SetValue(New TypedValue(1000, ID_C), 1)
                            acTypValArP.SetValue(New TypedValue(1000, OZNAKA_C), 2)

                            acTypValArP.SetValue(New TypedValue(1000, DN_CIJEVI), 3)
                            acTypValArP.SetValue(New TypedValue(1000, DN_ID), 4)
                            acTypValArP.SetValue(New TypedValue(1000, DEB_ST), 5)

                            acTypValArP.SetValue(New TypedValue(1000, DN_C), 6)

                            Dim rb2 As New ResultBuffer(acTypValArP)
                            acLinija.XData = rb2

                        End If

                        'IF CIJEV NA BETONSKIM ONASLONCIMA

                        If ID_C = OIB_C And OZNAKA_C = "DLC" Then
                            ' "DLC" lines only get the new record. Their geometry is left where it
                            ' is.
                            Dim acTypValArP(6) As TypedValue

                            acTypValArP.SetValue(New TypedValue(1001, LEJER_C + "_P"), 0)
                            acTypValArP.SetValue(New TypedValue(1000, ID_C), 1)
                            acTypValArP.SetValue(New TypedValue(1000, OZNAKA_C), 2)

                            acTypValArP.SetValue(New TypedValue(1000, DN_CIJEVI), 3)
                            acTypValArP.SetValue(New TypedValue(1000, DN_ID), 4)
                            acTypValArP.SetValue(New TypedValue(1000, DEB_ST), 5)

                            acTypValArP.SetValue(New TypedValue(1000, DN_C), 6)

                            Dim rb2 As New ResultBuffer(acTypValArP)
                            acLinija.XData = rb2
                        End If

                        If ID_C = OIB_C And OZNAKA_C = "DLC1" Then
                            If ID_OD_STARI_C = "ID" Or ID_OD_STARI_C = "OD" Then
                            Else
                                ID_OD_STARI_C = "ID"
                                DEB_ST_STARI_C = "0"
                            End If

                            ' For "DLC1" only the wall thickness matters, and the line moves down
                            ' as the wall grows. Example: stored wall 10, new 25 gives 15, so the
                            ' line drops 0.015.
                            Dim PROMJENA_DEBLJINE_CIJEVI As Double = CDbl(DEB_ST) - CDbl(DEB_ST_STARI_C)

                            If Not PROMJENA_DEBLJINE_CIJEVI = 0 Then
                                PROMJENA_DEBLJINE_CIJEVI = PROMJENA_DEBLJINE_CIJEVI * 0.001
                            End If

                            acLinija.StartPoint = New Point3d(acLinija.StartPoint.X, acLinija.StartPoint.Y - PROMJENA_DEBLJINE_CIJEVI, 0)
                            acLinija.EndPoint = New Point3d(acLinija.EndPoint.X, acLinija.EndPoint.Y - PROMJENA_DEBLJINE_CIJEVI, 0)

                            Dim acTypValArP(6) As TypedValue

                            acTypValArP.SetValue(New TypedValue(1001, LEJER_C + "_P"), 0)
                            acTypValArP.SetValue(New TypedValue(1000, ID_C), 1)
                            acTypValArP.SetValue(New TypedValue(1000, OZNAKA_C), 2)

                            acTypValArP.SetValue(New TypedValue(1000, DN_CIJEVI), 3)
                            acTypValArP.SetValue(New TypedValue(1000, DN_ID), 4)
                            acTypValArP.SetValue(New TypedValue(1000, DEB_ST), 5)

                            acTypValArP.SetValue(New TypedValue(1000, DN_C), 6)

                            Dim rb2 As New ResultBuffer(acTypValArP)
                            acLinija.XData = rb2

                        End If

                        If ID_C = OIB_C And OZNAKA_C = "DEBS" Then
                            If ID_OD_STARI_C = "ID" Or ID_OD_STARI_C = "OD" Then
                            Else
                                ID_OD_STARI_C = "ID"
                                DEB_ST_STARI_C = "0"
                            End If

                            ' Same downward shift as "DLC1", driven only by the change in wall
                            ' thickness.
                            Dim PROMJENA_DEBLJINE_STJENKE As Double = CDbl(DEB_ST) - CDbl(DEB_ST_STARI_C)

                            If Not PROMJENA_DEBLJINE_STJENKE = 0 Then
                                PROMJENA_DEBLJINE_STJENKE = PROMJENA_DEBLJINE_STJENKE * 0.001
                            End If

                            acLinija.StartPoint = New Point3d(acLinija.StartPoint.X, acLinija.StartPoint.Y - PROMJENA_DEBLJINE_STJENKE, 0)
                            acLinija.EndPoint = New Point3d(acLinija.EndPoint.X, acLinija.EndPoint.Y - PROMJENA_DEBLJINE_STJENKE, 0)

                            Dim acTypValArP(6) As TypedValue

                            acTypValArP.SetValue(New TypedValue(1001, LEJER_C + "_P"), 0)
                            acTypValArP.SetValue(New TypedValue(1000, ID_C), 1)
                            acTypValArP.SetValue(New TypedValue(1000, OZNAKA_C), 2)

                            acTypValArP.SetValue(New TypedValue(1000, DN_CIJEVI), 3)
                            acTypValArP.SetValue(New TypedValue(1000, DN_ID), 4)
                            acTypValArP.SetValue(New TypedValue(1000, DEB_ST), 5)

                            acTypValArP.SetValue(New TypedValue(1000, DN_C), 6)

                            Dim rb2 As New ResultBuffer(acTypValArP)
                            acLinija.XData = rb2

                            ' Right keeps everything after the first ten characters of the layer
                            ' name. A name shorter than ten characters gives a negative length,
                            ' which Right rejects with an ArgumentException.
                            Dim lejer_onasloncaId_pomoc As String = Right(LEJER_C, LEJER_C.Length - 10)
                            ' Must run after the move above. The adjusted end height is passed on
                            ' with the identifier from oib_cijevi_poslije, and the adjusted start
                            ' height with the one from oib_cijevi_prije.
                            Dim onaslonajuci_oib As String = oib_cijevi_poslije(ID_C, lejer_onasloncaId_pomoc)
                            PROMJENA_DUB_ISKOPA_L(onaslonajuci_oib, LEJER_C, acLinija.EndPoint.Y)

                            Dim onaslonajuci_oib1 As String = oib_cijevi_prije(ID_C, lejer_onasloncaId_pomoc)
                            PROMJENA_DUB_ISKOPA_D(onaslonajuci_oib1, LEJER_C, acLinija.StartPoint.Y)
                        End If

                    End If
                Next

            End If
            ' The line pass is committed on its own, so a failure in the text pass below does not
            ' undo any moves.
            acTrans.Commit()
            acTrans.Dispose()

        End Using

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acObjIdColl As New ObjectIdCollection

            Dim acTypValAr(2) As TypedValue

            acTypValAr.SetValue(New TypedValue(1001, LEJER_C + "_P"), 0)
            acTypValAr.SetValue(New TypedValue(DxfCode.LayerName, LEJER_C), 1)
            ' The entity-type filter takes a comma-separated list. The TypeOf check below still
            ' limits processing to DBText.
            acTypValAr.SetValue(New TypedValue(DxfCode.Start, "Text,"), 2)

            Dim acSelFtr As SelectionFilter = New SelectionFilter(acTypValAr)

            Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim acSSPrompt As PromptSelectionResult = ed.SelectAll(acSelFtr)

            If acSSPrompt.Status = PromptStatus.OK Then

                Dim acSSet As SelectionSet = acSSPrompt.Value

                acObjIdColl = New ObjectIdCollection(acSSet.GetObjectIds())

                For Each objId As ObjectId In acObjIdColl

                    Dim acEnt As Entity = acTrans.GetObject(objId, OpenMode.ForWrite)
                    If TypeOf acEnt Is DBText Then

                        Dim TEXT_DN As DBText = acEnt

                        Dim i As Integer = 0
                        Dim acRb1 As ResultBuffer = acEnt.GetXDataForApplication(LEJER_C + "_P")

                        ' Returning here discards only this pass's label changes, because the line
                        ' moves were already committed.
                        If acRb1 Is Nothing Then
                            acTrans.Dispose()
                            Return False
                        End If

                        For Each acXd As TypedValue In acRb1

                            If i = 1 Then
                                ID_C = acXd.Value.ToString
                            End If
                            If i = 2 Then
                                OZNAKA_C = acXd.Value.ToString
                            End If
                            If i = 3 Then
                                DN_STARI_C = acXd.Value.ToString
                            End If
                            If i = 4 Then
                                ID_OD_STARI_C = acXd.Value.ToString
                            End If
                            If i = 5 Then
                                DEB_ST_STARI_C = acXd.Value.ToString
                            End If
                            If i = 6 Then
                                DN_C = acXd.Value.ToString
                            End If
                            i = i + 1
                        Next

                        ' Same separator normalisation as in the line pass, so ids compare the
                        ' same way in both passes.
                        Dim decimal_provjera As Double = 0.6
                        If Mid(decimal_provjera.ToString, 2, 1) = "." Then
                            ID_C = ID_C.Replace(",", ".")
                            OZNAKA_C = OZNAKA_C.Replace(",", ".")

                            DN_STARI_C = DN_STARI_C.Replace(",", ".")
                            ID_OD_STARI_C = ID_OD_STARI_C.Replace(",", ".")
                            DEB_ST_STARI_C = DEB_ST_STARI_C.Replace(",", ".")
                            DN_C = DN_C.Replace(",", ".")
                        End If

                        If Mid(decimal_provjera.ToString, 2, 1) = "," Then
                            ID_C = ID_C.Replace(".", ",")
                            OZNAKA_C = OZNAKA_C.Replace(".", ",")

                            DN_STARI_C = DN_STARI_C.Replace(".", ",")
                            ID_OD_STARI_C = ID_OD_STARI_C.Replace(".", ",")
                            DEB_ST_STARI_C = DEB_ST_STARI_C.Replace(".", ",")
                            DN_C = DN_C.Replace(".", ",")
                        End If

                        'PROMJENA PJERVOTEKSTA KOD "L"
                        If ID_C = OIB_C And OZNAKA_C = "TDN" Then
                            ' Only the label changes, for example "400" becomes "DN400". The
                            ' text's own record keeps its old values.
                            TEXT_DN.TextString = "DN" & DN_CIJEVI
                        End If

                    End If
                Next

            End If
            acTrans.Commit()
            acTrans.Dispose()

        End Using

        ' Reached after both passes whether or not anything matched, so False also follows a
        ' successful update.
        Return False
    End Function

End Module
