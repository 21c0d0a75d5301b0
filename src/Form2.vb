' Computes and shows the hydraulic table for a storm-water channel network inside ZwCAD, and can
' push its results into the drawing. Form2_Load reads the channel tree and per-element data from
' shared variables and helper readers, and writes one grid row per pipe section. It then
' accumulates areas, runoff coefficients and flows along each channel, passes each channel's
' totals into the channel it drains into over several passes, and sizes every section with a
' velocity bisection on the Prandtl–Colebrook relation plus partial-filling tables. Grid rows come
' in blocks per channel: section rows, then a connection row and a blank row, with several string
' lists holding one entry per row so that one row index addresses all of them. Button2_Click draws
' the grid as framed sheets of 35 rows at a point the user picks, and Button3_Click rewrites pipe
' xdata and DN labels from the _f2 lists that the load filled.
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Geometry

''' <summary>
''' The form works on its grid and on shared lists and globals. Grid columns as the code uses them:
''' 0 channel name, 1 and 2 the shaft names at the two ends of a section, 3 length, 4 cumulative
''' length, 5 own area, 6 names of inflowing channels, 7 inflowing area, 8 own plus inflowing area,
''' 9 cumulative area, 10 coefficient, 11 and 12 reduction factors, 13 and 14 flows, 15 slope, 16
''' inner diameter, 17 Qmax, 18 Vmax, 19 filling in percent, 20 filling depth, 21 to 24
''' partial-filling ratios and velocity.
''' </summary>
Public Class Form2

    ''' <summary>
    ''' Form2_Shown turns off the control box, so this button is how the user leaves the form
    ''' without drawing or changing anything.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs the whole calculation before the form is first shown, in four stages over the same
    ''' grid. First it builds rows per channel section from the tree lists and the element readers.
    ''' Second it totals each channel block into its connection row. Third it runs gornja_granica +
    ''' 2 passes that feed every channel's running values into the row where it joins another
    ''' channel and then rebuild the running sums. Last it computes final flows and sizes the pipes.
    ''' The sizing stage can end the load with a warning and Me.Close when a table lookup or the
    ''' filling check fails, which leaves the grid partly filled.
    ''' </summary>
    Private Sub Form2_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' ZA AUTOMATSKO
        If KORISITI_AUTOMATSKO_DIMENZIONIRANJE = 1 Then
            ' Button3 writes sized profiles into the drawing, so it is offered only when automatic
            ' sizing is on as the form loads. A failed profile choice below turns the shared flag
            ' off but leaves the button as set here.
            Button3.Visible = True
        Else
            Button3.Visible = False

        End If


        ' These lists run parallel to the grid rows: every row added below gets one "0" in each,
        ' so a list index equals a row index. Koncentrirani_protok2 holds a row's own concentrated
        ' value, Koncentrirani_dotok2 the value flowing in from upstream channels, and
        ' Protjecajne_površine_kanala2 a running sum along the channel. The Količina_ lists and
        ' Lista_Qs do the same for flows, and the _Lloyd_DAVISA lists hold own plus inflow.
        Dim Lista_Koncentrirani_dotok2 As New List(Of String)
        Dim Lista_Koncentrirani_protok2 As New List(Of String)
        Dim Lista_Protjecajne_površine_kanala2 As New List(Of String)
        Dim Lista_Koncentrirani_protok2_Lloyd_DAVISA As New List(Of String)
        Dim Lista_Količina_protoka2 As New List(Of String)
        Dim Lista_Količina_dotoka2 As New List(Of String)
        Dim Lista_Količina_protoka2_Lloyd_DAVISA As New List(Of String)
        Dim Lista_Qs As New List(Of String)

        ' The _f2 lists are shared with Button3_Click, which looks them up by grid row. They are
        ' emptied here and refilled in step with the rows.
        Lista_Oib_cijevi_f2.Clear()
        Lista_ID_OD_cijevi_f2.Clear()
        Lista_MAT_cijevi_f2.Clear()
        Lista_debljina_stjenke_f2.Clear()


        ' red_broj is the index of the row being written. It moves by one per section row, and by
        ' one more at a channel end because that end adds a connection row and a blank row.
        Dim red_broj As Integer = 0
        ' Each entry of nod_root1, taken from last to first, is a parent, and NOD_ROOT is scanned
        ' from its end for entries that name that parent. The same index NOD_ROOT.Count - 1 - x is
        ' also used on NOD_ime and NOD_STRING, so these lists and NOD_LEVEL must be parallel and
        ' of equal length.
        For i = 0 To nod_root1.Count - 1


            Dim ROOT As String = nod_root1(nod_root1.Count - 1 - i)

            For x = 0 To NOD_ROOT.Count - 1  'tražim child koji danog parenta

                Dim ST As String = NOD_ROOT(NOD_ROOT.Count - 1 - x)

                If ST = ROOT Then


                    ' SJ is the number paired with the node name in LISTA_IMENA and LISTA_BROJEVA.
                    ' The loop does not stop at a match, so the last match wins, and with no match
                    ' SJ stays "0". SJ keys both the element path and the "ESS_KANAL_" & SJ name
                    ' passed to the readers.
                    Dim SJ As String = "0"

                    For o = 0 To LISTA_BROJEVA.Count - 1
                        If LISTA_IMENA(o) = NOD_ime(NOD_ROOT.Count - 1 - x) Then
                            SJ = LISTA_BROJEVA(o)

                        End If
                    Next

                    ' The path is a ";"-separated list of element ids. Ids starting with "R" are
                    ' read as shafts, and the id right after a shaft is read as the pipe that
                    ' follows it, so a shaft that is not the channel's last id must have a
                    ' following id.
                    Dim Grana As String = oibovi_postojeceg_kanala_obrnuto(SJ)

                    Dim lista_Grana() As String = Grana.Split(";")

                    For oki = 0 To UBound(lista_Grana)

                        ' Reset before each read so the code can tell whether ocitaj_podatke_ro
                        ' found the shaft. If the name is still "0" afterwards, the element adds
                        ' no row and red_broj stays put.
                        GLOBAL_NAZIV_OKNA = "0"


                        ' Only ids starting with "R" start work. Pipe ids are read through the
                        ' shaft that comes before them.
                        If Microsoft.VisualBasic.Left(lista_Grana(oki), 1) = "R" Then

                            ocitaj_podatke_ro(lista_Grana(oki), "ESS_KANAL_" & SJ)

                            If GLOBAL_NAZIV_OKNA <> "0" Then

                                ' Three cases follow. The first shaft opens the channel's first
                                ' section row. The last shaft closes the channel with a connection
                                ' row and a blank row. Any other shaft opens a further section row
                                ' and names itself on the previous row.
                                If oki = 0 Then


                                    ' Each DataGridView row added here is matched by one Add on
                                    ' each of the twelve parallel lists. Later code indexes all of
                                    ' them by row number, so dropping or adding a single Add would
                                    ' shift every list against the grid.
                                    DataGridView1.Rows().Add()

                                    Lista_Koncentrirani_protok2.Add("0")
                                    Lista_Koncentrirani_dotok2.Add("0")
                                    Lista_Protjecajne_površine_kanala2.Add("0")
                                    Lista_Koncentrirani_protok2_Lloyd_DAVISA.Add("0")

                                    Lista_Oib_cijevi_f2.Add("0")
                                    Lista_ID_OD_cijevi_f2.Add("0")
                                    Lista_MAT_cijevi_f2.Add("0")
                                    Lista_debljina_stjenke_f2.Add("0")
                                    Lista_Količina_protoka2.Add("0")
                                    Lista_Količina_dotoka2.Add("0")
                                    Lista_Količina_protoka2_Lloyd_DAVISA.Add("0")
                                    Lista_Qs.Add("0")
                                    ' Column 0 gets the channel name and column 2 this shaft.
                                    ' Column 1 of this row is filled only when the next shaft
                                    ' along the path is read.
                                    DataGridView1.Rows(red_broj).Cells(0).Value = NOD_ime(NOD_ROOT.Count - 1 - x)


                                    DataGridView1.Rows(red_broj).Cells(2).Value = GLOBAL_NAZIV_OKNA


                                    ' The pipe after the shaft is read next. Every GLOBAL_ value
                                    ' copied into this row below, including the data string, slope
                                    ' and DN, is taken as it stands right after this call.
                                    ocitaj_podatke_CIJEV(lista_Grana(oki + 1), "ESS_KANAL_" & SJ)

                                    DataGridView1.Rows(red_broj).Cells(3).Value = GLOBAL_DULJINA_CIJEVI


                                    Lista_Oib_cijevi_f2(red_broj) = GLOBAL_OIB_CIJEVI

                                    Lista_ID_OD_cijevi_f2(red_broj) = GLOBAL_DN_ID_CIJEVI
                                    Lista_MAT_cijevi_f2(red_broj) = GLOBAL_MATERIJAL_CIJEVI_C
                                    Lista_debljina_stjenke_f2(red_broj) = GLOBAL_DEB_STJENKE_F2


                                    ' On a channel's first row, the cumulative length in column 4
                                    ' equals the section's own length.
                                    DataGridView1.Rows(red_broj).Cells(4).Value = DataGridView1.Rows(red_broj).Cells(3).Value

                                    ' The data string must have at least 18 fields. Fields 4/5,
                                    ' 8/9 and 12/13 are coefficient and area pairs, fields 6, 10
                                    ' and 14 are concentrated values, and field 17 is the
                                    ' section's own flow.
                                    Dim Lista3() As String = GLOBAL_PODACI_PRORACUNA.Split(";")

                                    For x1 = 0 To UBound(Lista3)
                                        ' 0.6.ToString follows the current culture, so its second
                                        ' character shows the decimal separator. Each field is
                                        ' rewritten to use that separator so that CDbl can parse
                                        ' it; for example, "12.5" becomes "12,5" under a culture
                                        ' that prints "0,6".
                                        Dim pokazaci As Double = 0.6

                                        If Mid(pokazaci.ToString, 2, 1) = "." Then
                                            Lista3(x1) = Lista3(x1).Replace(",", ".")

                                        End If
                                        If Mid(pokazaci.ToString, 2, 1) = "," Then
                                            Lista3(x1) = Lista3(x1).Replace(".", ",")

                                        End If


                                    Next


                                    ' FF1 is the section's total area. With no inflow yet, it goes
                                    ' to column 5 (own), column 8 (own plus inflow) and column 9
                                    ' (running sum), which are all the same on a first row.
                                    Dim FF1 As Double = CDbl(Lista3(5)) + CDbl(Lista3(9)) + CDbl(Lista3(13))
                                    DataGridView1.Rows(red_broj).Cells(5).Value = FF1.ToString

                                    ' Field 17 is converted from string to Double implicitly under
                                    ' the current culture. It seeds the own flow, the
                                    ' own-plus-inflow flow and the running flow Lista_Qs.
                                    Dim FF7 As Double = Lista3(17)
                                    DataGridView1.Rows(red_broj).Cells(13).Value = FF7.ToString

                                    Lista_Količina_protoka2(red_broj) = FF7.ToString
                                    Lista_Količina_protoka2_Lloyd_DAVISA(red_broj) = FF7.ToString
                                    Lista_Qs(red_broj) = FF7.ToString


                                    DataGridView1.Rows(red_broj).Cells(8).Value = FF1.ToString
                                    DataGridView1.Rows(red_broj).Cells(9).Value = FF1.ToString


                                    ' FF10 sums the three concentrated values and seeds the own,
                                    ' own-plus-inflow and running concentrated lists alike.
                                    Dim FF10 As Double = CDbl(Lista3(6)) + CDbl(Lista3(10)) + CDbl(Lista3(14))
                                    DataGridView1.Rows(red_broj).Cells(14).Value = FF10.ToString


                                    Lista_Koncentrirani_protok2(red_broj) = FF10.ToString
                                    Lista_Koncentrirani_protok2_Lloyd_DAVISA(red_broj) = FF10.ToString
                                    Lista_Protjecajne_površine_kanala2(red_broj) = FF10.ToString
                                    Dim komad As Double = 0
                                    Dim suma_P_komadic As Double = 0

                                    Dim TTT1 As Double = 0
                                    Dim TTT2 As Double = 0
                                    Dim TTT3 As Double = 0


                                    ' Column 10 is the area-weighted mean of the three
                                    ' coefficients, counting only parts with a positive area.
                                    ' Example: areas 2 and 3 with coefficients 0.9 and 0.4 give
                                    ' (1.8 + 1.2) / 5 = 0.6.
                                    If CDbl(Lista3(5)) > 0 Then
                                        suma_P_komadic = suma_P_komadic + CDbl(Lista3(5))
                                        TTT1 = CDbl(Lista3(4)) * CDbl(Lista3(5))
                                    End If
                                    If CDbl(Lista3(9)) > 0 Then
                                        suma_P_komadic = suma_P_komadic + CDbl(Lista3(9))
                                        TTT2 = CDbl(Lista3(8)) * CDbl(Lista3(9))
                                    End If
                                    If CDbl(Lista3(13)) > 0 Then
                                        suma_P_komadic = suma_P_komadic + CDbl(Lista3(13))
                                        TTT3 = CDbl(Lista3(12)) * CDbl(Lista3(13))
                                    End If


                                    ' With no positive area the division is 0/0, which for Double
                                    ' gives NaN rather than an exception. The check on column 5
                                    ' then sets the coefficient to 0 when the total area printed
                                    ' as "0".
                                    komad = (TTT1 + TTT2 + TTT3) / suma_P_komadic
                                    If DataGridView1.Rows(red_broj).Cells(5).Value = "0" Then
                                        komad = 0
                                    End If

                                    DataGridView1.Rows(red_broj).Cells(10).Value = komad.ToString


                                    ' Column 11 is 1 − 0.005·√L, with L the cumulative length from
                                    ' column 4. For L = 400 m, √L = 20 and the factor is 0.9.
                                    Dim o1 As Double = CDbl(DataGridView1.Rows(red_broj).Cells(4).Value)

                                    Dim PR As Double = System.Math.Sqrt(o1)
                                    Dim SU As Double = 1 - 0.005 * PR

                                    DataGridView1.Rows(red_broj).Cells(11).Value = SU.ToString


                                    Dim BB1 As Double = 1


                                    ' Column 12 is 1 / A^(1/H_N) for a cumulative area A above 1,
                                    ' and 1 otherwise. With H_N = 4 and A = 16 it is 1/2 = 0.5.
                                    If CDbl(DataGridView1.Rows(red_broj).Cells(9).Value) > 1 Then
                                        Dim LL1 As Double = (1 / H_N)
                                        Dim LL2 As Double = CDbl(DataGridView1.Rows(red_broj).Cells(9).Value)
                                        BB1 = LL2 ^ LL1
                                        BB1 = 1 / BB1
                                    End If


                                    DataGridView1.Rows(red_broj).Cells(12).Value = BB1.ToString

                                    'ovdje poziva za postavljanje za ID i OD cijevi GLOBAL_PAD_CIJEVI

                                    For iiG = 0 To NOD_STRING.Count - 1


                                        ' Column 6 collects the direct children of this channel's
                                        ' node: entries whose path contains this path followed by
                                        ' "\" and whose NOD_LEVEL equals the number of segments in
                                        ' this path. Example: for "K1\K2" (two segments), only
                                        ' entries containing "K1\K2\" with level 2 count. The
                                        ' equality test skips the node itself.
                                        If NOD_STRING(iiG) = NOD_STRING(NOD_STRING.Count - 1 - x) Then
                                        Else
                                            If InStr(1, NOD_STRING(iiG), NOD_STRING(NOD_STRING.Count - 1 - x) & "\", CompareMethod.Binary) = 0 Then

                                            Else
                                                Dim lst_oba() As String = NOD_STRING(NOD_STRING.Count - 1 - x).Split("\")

                                                If NOD_LEVEL(iiG) = UBound(lst_oba) + 1 Then


                                                    ' An unset cell passes the "" test because VB
                                                    ' compares Nothing and "" as equal. So the first
                                                    ' name goes in bare and each later one follows a
                                                    ' ";".
                                                    If DataGridView1.Rows(red_broj).Cells(6).Value = "" Then
                                                        DataGridView1.Rows(red_broj).Cells(6).Value = NOD_ime(iiG)
                                                    Else
                                                        DataGridView1.Rows(red_broj).Cells(6).Value = DataGridView1.Rows(red_broj).Cells(6).Value & ";" & NOD_ime(iiG)
                                                    End If

                                                End If


                                            End If

                                        End If
                                    Next

                                    ' The slope is stored as a magnitude because the sizing stage
                                    ' uses it as a positive gradient. The shared GLOBAL_PAD_CIJEVI
                                    ' itself is changed here.
                                    If GLOBAL_PAD_CIJEVI < 0 Then
                                        GLOBAL_PAD_CIJEVI = GLOBAL_PAD_CIJEVI * (-1)
                                    End If

                                    ' Column 15 takes the slope and column 16 takes GLOBAL_DN, the
                                    ' diameter the sizing stage works with when automatic sizing
                                    ' is off.
                                    DataGridView1.Rows(red_broj).Cells(15).Value = GLOBAL_PAD_CIJEVI
                                    DataGridView1.Rows(red_broj).Cells(16).Value = GLOBAL_DN


                                Else
                                    'OVO JE SADA ZA IZLJEVNO OKNO

                                    If oki = UBound(lista_Grana) Then

                                        ' At the channel's last shaft two rows are added: a
                                        ' connection row, which later code recognizes only by the
                                        ' translated name in column 0, and an empty separator. A
                                        ' block is therefore its section rows, then the connection
                                        ' row at KRAJ + 1 and the blank row at KRAJ + 2, and the
                                        ' next channel starts at KRAJ + 3.
                                        DataGridView1.Rows().Add()

                                        Lista_Koncentrirani_protok2.Add("0")
                                        Lista_Koncentrirani_dotok2.Add("0")
                                        Lista_Protjecajne_površine_kanala2.Add("0")
                                        Lista_Koncentrirani_protok2_Lloyd_DAVISA.Add("0")

                                        Lista_Oib_cijevi_f2.Add("0")
                                        Lista_ID_OD_cijevi_f2.Add("0")
                                        Lista_MAT_cijevi_f2.Add("0")
                                        Lista_debljina_stjenke_f2.Add("0")
                                        Lista_Količina_protoka2.Add("0")
                                        Lista_Količina_dotoka2.Add("0")
                                        Lista_Količina_protoka2_Lloyd_DAVISA.Add("0")
                                        Lista_Qs.Add("0")

                                        ' The last shaft becomes column 1 of the final section
                                        ' row, so that row's column 1 names the shaft the whole
                                        ' channel ends in. The inflow matching in the propagation
                                        ' passes relies on this.
                                        DataGridView1.Rows(red_broj - 1).Cells(1).Value = GLOBAL_NAZIV_OKNA
                                        DataGridView1.Rows(red_broj).Cells(0).Value = Lista_Prijevod_Hidraulika(98) '"SPOJNA LINIJA"

                                        DataGridView1.Rows().Add()

                                        Lista_Koncentrirani_protok2.Add("0")
                                        Lista_Koncentrirani_dotok2.Add("0")
                                        Lista_Protjecajne_površine_kanala2.Add("0")
                                        Lista_Koncentrirani_protok2_Lloyd_DAVISA.Add("0")

                                        Lista_Oib_cijevi_f2.Add("0")
                                        Lista_ID_OD_cijevi_f2.Add("0")
                                        Lista_MAT_cijevi_f2.Add("0")
                                        Lista_debljina_stjenke_f2.Add("0")
                                        Lista_Količina_protoka2.Add("0")
                                        Lista_Količina_dotoka2.Add("0")
                                        Lista_Količina_protoka2_Lloyd_DAVISA.Add("0")
                                        Lista_Qs.Add("0")

                                        ' Together with the increment at the end of the shaft
                                        ' case, this moves red_broj past both new rows.
                                        red_broj = red_broj + 1

                                        ' Two entries are added to the shared OIBOVI_CIJEVI_1 list
                                        ' for the two rows that carry no pipe.
                                        OIBOVI_CIJEVI_1.Add("0")
                                        OIBOVI_CIJEVI_1.Add("0")


                                    Else


                                        DataGridView1.Rows().Add()

                                        Lista_Koncentrirani_protok2.Add("0")
                                        Lista_Koncentrirani_dotok2.Add("0")
                                        Lista_Protjecajne_površine_kanala2.Add("0")
                                        Lista_Koncentrirani_protok2_Lloyd_DAVISA.Add("0")

                                        Lista_Oib_cijevi_f2.Add("0")
                                        Lista_ID_OD_cijevi_f2.Add("0")
                                        Lista_MAT_cijevi_f2.Add("0")
                                        Lista_debljina_stjenke_f2.Add("0")
                                        Lista_Količina_protoka2.Add("0")
                                        Lista_Količina_dotoka2.Add("0")
                                        Lista_Količina_protoka2_Lloyd_DAVISA.Add("0")
                                        Lista_Qs.Add("0")


                                        DataGridView1.Rows(red_broj).Cells(0).Value = NOD_ime(NOD_ROOT.Count - 1 - x)

                                        DataGridView1.Rows(red_broj).Cells(2).Value = GLOBAL_NAZIV_OKNA
                                        ' A middle shaft ends the previous section (its column 1)
                                        ' and starts this one (column 2), so consecutive rows
                                        ' share a shaft name.
                                        DataGridView1.Rows(red_broj - 1).Cells(1).Value = GLOBAL_NAZIV_OKNA

                                        ocitaj_podatke_CIJEV(lista_Grana(oki + 1), "ESS_KANAL_" & SJ)

                                        DataGridView1.Rows(red_broj).Cells(3).Value = GLOBAL_DULJINA_CIJEVI

                                        Lista_Oib_cijevi_f2(red_broj) = GLOBAL_OIB_CIJEVI

                                        Lista_ID_OD_cijevi_f2(red_broj) = GLOBAL_DN_ID_CIJEVI
                                        Lista_MAT_cijevi_f2(red_broj) = GLOBAL_MATERIJAL_CIJEVI_C
                                        Lista_debljina_stjenke_f2(red_broj) = GLOBAL_DEB_STJENKE_F2


                                        ' Cumulative length grows row by row: a previous total of
                                        ' 120 m and a 35 m section give 155 m. If the previous
                                        ' total is empty this cell stays empty, and CDbl later
                                        ' reads it as 0.
                                        If DataGridView1.Rows(red_broj - 1).Cells(4).Value <> "" Then
                                            Dim tr1 As Double = CDbl(DataGridView1.Rows(red_broj - 1).Cells(4).Value) + CDbl(DataGridView1.Rows(red_broj).Cells(3).Value)
                                            DataGridView1.Rows(red_broj).Cells(4).Value = tr1.ToString
                                        End If


                                        Dim Lista3() As String = GLOBAL_PODACI_PRORACUNA.Split(";")

                                        For x1 = 0 To UBound(Lista3)

                                            Dim pokazaci As Double = 0.6

                                            If Mid(pokazaci.ToString, 2, 1) = "." Then
                                                Lista3(x1) = Lista3(x1).Replace(",", ".")

                                            End If
                                            If Mid(pokazaci.ToString, 2, 1) = "," Then
                                                Lista3(x1) = Lista3(x1).Replace(".", ",")

                                            End If


                                        Next


                                        ' Columns 5 and 8 take this section's own area. Column 9
                                        ' becomes a running total only further below, and only
                                        ' when the previous row has one.
                                        Dim FF1 As Double = CDbl(Lista3(5)) + CDbl(Lista3(9)) + CDbl(Lista3(13))
                                        DataGridView1.Rows(red_broj).Cells(5).Value = FF1.ToString
                                        DataGridView1.Rows(red_broj).Cells(8).Value = FF1.ToString


                                        Dim FF7 As Double = Lista3(17)
                                        DataGridView1.Rows(red_broj).Cells(13).Value = FF7.ToString
                                        Lista_Količina_protoka2(red_broj) = FF7.ToString
                                        Lista_Količina_protoka2_Lloyd_DAVISA(red_broj) = FF7.ToString
                                        Lista_Qs(red_broj) = FF7.ToString

                                        ' Lista_Qs, column 9 and Protjecajne_površine_kanala2 are
                                        ' running sums along the channel, each the previous row's
                                        ' total plus this row's value. For flows of 3 and 2, the
                                        ' second row holds 5.
                                        If DataGridView1.Rows(red_broj - 1).Cells(9).Value <> "" Then
                                            Dim rt1 As Double = CDbl(Lista_Qs(red_broj - 1)) + CDbl(Lista_Količina_protoka2(red_broj))
                                            Lista_Qs(red_broj) = rt1.ToString
                                        End If


                                        If DataGridView1.Rows(red_broj - 1).Cells(9).Value <> "" Then
                                            Dim t8 As Double = CDbl(DataGridView1.Rows(red_broj - 1).Cells(9).Value) + CDbl(DataGridView1.Rows(red_broj).Cells(5).Value)
                                            DataGridView1.Rows(red_broj).Cells(9).Value = t8.ToString
                                        End If


                                        Dim FF10 As Double = CDbl(Lista3(6)) + CDbl(Lista3(10)) + CDbl(Lista3(14))
                                        DataGridView1.Rows(red_broj).Cells(14).Value = FF10.ToString

                                        Lista_Koncentrirani_protok2(red_broj) = FF10.ToString
                                        Lista_Koncentrirani_protok2_Lloyd_DAVISA(red_broj) = FF10.ToString


                                        If DataGridView1.Rows(red_broj - 1).Cells(9).Value <> "" Then
                                            Dim t9 As Double = CDbl(Lista_Protjecajne_površine_kanala2(red_broj - 1)) + CDbl(Lista_Koncentrirani_protok2(red_broj))
                                            Lista_Protjecajne_površine_kanala2(red_broj) = t9.ToString
                                        End If


                                        Dim komad As Double = 0
                                        Dim suma_P_komadic As Double = 0

                                        Dim TTT1 As Double = 0
                                        Dim TTT2 As Double = 0
                                        Dim TTT3 As Double = 0
                                        Dim suma_PPP As Double

                                        If CDbl(Lista3(5)) > 0 Then
                                            suma_P_komadic = suma_P_komadic + CDbl(Lista3(5))
                                            TTT1 = CDbl(Lista3(4)) * CDbl(Lista3(5))

                                        End If
                                        If CDbl(Lista3(9)) > 0 Then
                                            suma_P_komadic = suma_P_komadic + CDbl(Lista3(9))
                                            TTT2 = CDbl(Lista3(8)) * CDbl(Lista3(9))
                                        End If
                                        If CDbl(Lista3(13)) > 0 Then
                                            suma_P_komadic = suma_P_komadic + CDbl(Lista3(13))
                                            TTT3 = CDbl(Lista3(12)) * CDbl(Lista3(13))
                                        End If

                                        suma_PPP = (TTT1 + TTT2 + TTT3)
                                        komad = (TTT1 + TTT2 + TTT3) / suma_P_komadic

                                        ' The coefficient is merged with the previous row's,
                                        ' weighted by that row's cumulative area. Own 0.5 over
                                        ' area 2 and previous 0.8 over area 6 give (1 + 4.8) / 8 =
                                        ' 0.725.
                                        If DataGridView1.Rows(red_broj - 1).Cells(10).Value <> "" Then
                                            Dim oli1 As Double = CDbl(DataGridView1.Rows(red_broj - 1).Cells(10).Value)
                                            Dim oli2 As Double = CDbl(DataGridView1.Rows(red_broj - 1).Cells(9).Value)
                                            komad = (komad * suma_P_komadic + oli1 * oli2)
                                            komad = komad / (suma_P_komadic + oli2)
                                        End If

                                        ' When the section's weighted sum is zero, the previous
                                        ' row's coefficient is carried over. This also replaces
                                        ' the NaN that 0/0 gives above when the section has no
                                        ' positive area.
                                        If suma_PPP = 0 Then
                                            If DataGridView1.Rows(red_broj - 1).Cells(10).Value <> "" Then
                                                komad = CDbl(DataGridView1.Rows(red_broj - 1).Cells(10).Value)
                                            End If

                                        End If

                                        DataGridView1.Rows(red_broj).Cells(10).Value = komad.ToString


                                        ' The same two factors as on a first row, now computed
                                        ' from this row's cumulative length and cumulative area.
                                        Dim o1 As Double = CDbl(DataGridView1.Rows(red_broj).Cells(4).Value)

                                        Dim PR As Double = System.Math.Sqrt(o1)
                                        Dim SU As Double = 1 - 0.005 * PR

                                        DataGridView1.Rows(red_broj).Cells(11).Value = SU.ToString


                                        Dim BB1 As Double = 1


                                        If CDbl(DataGridView1.Rows(red_broj).Cells(9).Value) > 1 Then
                                            Dim LL1 As Double = (1 / H_N)
                                            Dim LL2 As Double = CDbl(DataGridView1.Rows(red_broj).Cells(9).Value)
                                            BB1 = LL2 ^ LL1
                                            BB1 = 1 / BB1
                                        End If


                                        DataGridView1.Rows(red_broj).Cells(12).Value = BB1.ToString

                                        'ovdje poziva za postavljanje za ID i OD cijevi GLOBAL_PAD_CIJEVI

                                        For iiG = 0 To NOD_STRING.Count - 1


                                            ' This is the same child scan as on a channel's first
                                            ' row, so every section row of a channel lists the
                                            ' same child channels in column 6. The propagation
                                            ' stage later clears or trims those names on rows
                                            ' whose shaft does not match where the child ends.
                                            If NOD_STRING(iiG) = NOD_STRING(NOD_STRING.Count - 1 - x) Then
                                            Else
                                                If InStr(1, NOD_STRING(iiG), NOD_STRING(NOD_STRING.Count - 1 - x) & "\", CompareMethod.Binary) = 0 Then

                                                Else
                                                    Dim lst_oba() As String = NOD_STRING(NOD_STRING.Count - 1 - x).Split("\")

                                                    If NOD_LEVEL(iiG) = UBound(lst_oba) + 1 Then


                                                        If DataGridView1.Rows(red_broj).Cells(6).Value = "" Then
                                                            DataGridView1.Rows(red_broj).Cells(6).Value = NOD_ime(iiG)
                                                        Else
                                                            DataGridView1.Rows(red_broj).Cells(6).Value = DataGridView1.Rows(red_broj).Cells(6).Value & ";" & NOD_ime(iiG)
                                                        End If

                                                    End If


                                                End If

                                            End If
                                        Next



                                        If GLOBAL_PAD_CIJEVI < 0 Then
                                            GLOBAL_PAD_CIJEVI = GLOBAL_PAD_CIJEVI * (-1)
                                        End If

                                        DataGridView1.Rows(red_broj).Cells(15).Value = GLOBAL_PAD_CIJEVI
                                        DataGridView1.Rows(red_broj).Cells(16).Value = GLOBAL_DN


                                    End If


                                End If

                                ' red_broj moves only when a shaft read succeeded, so the rows
                                ' stay contiguous.
                                red_broj = red_broj + 1

                            End If

                        End If


                    Next
                End If
            Next


        Next

        '**************************************************

        Dim POCETAK_PRODULJAVANJA As Integer = 0
        ' Each channel block is totalled into its connection row. Lengths (column 3), own areas
        ' (column 5), concentrated values and own flows from rows POCETAK to KRAJ are added to
        ' that row, which is coloured aqua.
        Dim KRAJ_PRODULJAVANJA As Integer = 0

        For m = 0 To DataGridView1.Rows.Count - 1

            ' Connection rows are found only by the translated text in column 0, so a channel
            ' whose name equals that text would be taken for one.
            If DataGridView1.Rows(m).Cells(0).Value = Lista_Prijevod_Hidraulika(98) Then
                'ovdje se nalazimo na redu spojne linije

                KRAJ_PRODULJAVANJA = m - 1

                ' Blank cells are set to "0" first so the CDbl sums below start from zero.
                If DataGridView1.Rows(KRAJ_PRODULJAVANJA + 1).Cells(3).Value = "" Then
                    DataGridView1.Rows(KRAJ_PRODULJAVANJA + 1).Cells(3).Value = "0"
                End If

                If DataGridView1.Rows(KRAJ_PRODULJAVANJA + 1).Cells(5).Value = "" Then
                    DataGridView1.Rows(KRAJ_PRODULJAVANJA + 1).Cells(5).Value = "0"
                End If

                DataGridView1.Rows(m).DefaultCellStyle.BackColor = Color.Aqua

                For s = POCETAK_PRODULJAVANJA To KRAJ_PRODULJAVANJA

                    Dim cc8 As Double = CDbl(DataGridView1.Rows(KRAJ_PRODULJAVANJA + 1).Cells(3).Value) + CDbl(DataGridView1.Rows(s).Cells(3).Value)
                    DataGridView1.Rows(KRAJ_PRODULJAVANJA + 1).Cells(3).Value = cc8.ToString


                    Dim cc9 As Double = CDbl(DataGridView1.Rows(KRAJ_PRODULJAVANJA + 1).Cells(5).Value) + CDbl(DataGridView1.Rows(s).Cells(5).Value)
                    DataGridView1.Rows(KRAJ_PRODULJAVANJA + 1).Cells(5).Value = cc9.ToString


                    Dim c123 As Double = CDbl(Lista_Koncentrirani_protok2(KRAJ_PRODULJAVANJA + 1)) + CDbl(Lista_Koncentrirani_protok2(s))
                    Lista_Koncentrirani_protok2(KRAJ_PRODULJAVANJA + 1) = c123.ToString

                    Dim c1234 As Double = CDbl(Lista_Količina_protoka2(KRAJ_PRODULJAVANJA + 1)) + CDbl(Lista_Količina_protoka2(s))
                    Lista_Količina_protoka2(KRAJ_PRODULJAVANJA + 1) = c1234.ToString

                Next

                ' This skips the connection row and the blank row: KRAJ + 3 is the first section
                ' row of the next block.
                POCETAK_PRODULJAVANJA = KRAJ_PRODULJAVANJA + 3

            End If

        Next

        '*************************************************

        gornja_granica = gornja_granica + 2

        ' Each pass feeds every channel's running totals into the row where it joins another
        ' channel, then rebuilds the running sums, so a value moves one junction further per pass.
        ' The pass count must therefore be at least the depth of the channel tree. gornja_granica
        ' is shared and is raised by two on each load.
        For xx = 0 To gornja_granica

            ' A row that several channels flow into starts each pass with no inflow.
            For R1 = 0 To DataGridView1.Rows.Count - 1
                If InStr(1, DataGridView1.Rows(R1).Cells(6).Value, ";", CompareMethod.Binary) > 0 Then
                    ' Rows fed by a single channel need no reset, since their inflow is assigned
                    ' outright below rather than added.
                    DataGridView1.Rows(R1).Cells(7).Value = "0"
                    Lista_Koncentrirani_dotok2(R1) = "0"
                    Lista_Količina_dotoka2(R1) = "0"
                End If
            Next

            Dim KRAJ_PRODULJAVANJA7 As Integer = 0
            For D1 = 0 To DataGridView1.Rows.Count - 1

                If DataGridView1.Rows(D1).Cells(0).Value = Lista_Prijevod_Hidraulika(98) Then
                    'ovdje se nalazimo na redu spojne linije

                    KRAJ_PRODULJAVANJA7 = D1 - 1

                    ' The channel ending at this connection row is named in column 0 of its last
                    ' section row, and that row's column 1 names the shaft it ends in.
                    Dim pocinje_u_Ovom_Oknu As String = DataGridView1.Rows(D1 - 1).Cells(0).Value

                    For T3 = 0 To DataGridView1.Rows.Count - 1

                        ' Rows are scanned from the bottom. T4 is the row's list of child channels
                        ' from column 6.
                        Dim T4 As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(6).Value

                        If DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(6).Value <> "" Then

                            If InStr(1, T4, ";", CompareMethod.Binary) = 0 Then

                                If T4 = pocinje_u_Ovom_Oknu Then

                                    ' A downstream row receives this channel only if its own
                                    ' column 2 shaft is the shaft where the channel ends. On any
                                    ' other row listing the channel as a single name, the else
                                    ' branch clears the name, so after one pass only the junction
                                    ' row keeps it.
                                    If DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(2).Value = DataGridView1.Rows(D1 - 1).Cells(1).Value Then


                                        '''''''''''''''''''START
                                        For L1 = DataGridView1.Rows.Count - 1 - T3 To DataGridView1.Rows.Count - 1
                                            ' This loop only checks that a connection row lies at
                                            ' or below the target row, and it stops at the first
                                            ' one found. All writes go to the target row itself.
                                            If DataGridView1.Rows(L1).Cells(0).Value = Lista_Prijevod_Hidraulika(98) Then

                                                ' Column 7 takes the upstream channel's cumulative
                                                ' area, and column 8 becomes own area plus that
                                                ' inflow.
                                                DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(7).Value = DataGridView1.Rows(D1 - 1).Cells(9).Value

                                                Dim H3 As Double = (CDbl(DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(5).Value) + CDbl(DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(7).Value))
                                                DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(8).Value = H3.ToString

                                                ' The concentrated and flow inflows come from the
                                                ' upstream channel's running totals on its last
                                                ' section row. The _Lloyd_DAVISA values become own
                                                ' plus inflow.
                                                Lista_Koncentrirani_dotok2(DataGridView1.Rows.Count - 1 - T3) = Lista_Protjecajne_površine_kanala2(D1 - 1)

                                                Lista_Količina_dotoka2(DataGridView1.Rows.Count - 1 - T3) = Lista_Qs(D1 - 1)

                                                Dim H4 As Double = CDbl(Lista_Koncentrirani_protok2(DataGridView1.Rows.Count - 1 - T3)) + CDbl(Lista_Koncentrirani_dotok2(DataGridView1.Rows.Count - 1 - T3))

                                                Lista_Koncentrirani_protok2_Lloyd_DAVISA(DataGridView1.Rows.Count - 1 - T3) = H4.ToString

                                                Dim H5 As Double = CDbl(Lista_Količina_protoka2(DataGridView1.Rows.Count - 1 - T3)) + CDbl(Lista_Količina_dotoka2(DataGridView1.Rows.Count - 1 - T3))

                                                Lista_Količina_protoka2_Lloyd_DAVISA(DataGridView1.Rows.Count - 1 - T3) = H5.ToString


                                                Exit For
                                            End If
                                        Next
                                        '''''''''''''''''''END

                                    Else

                                        'ovo je ako u sljedećem oknu dosjeda iz dva smjera
                                        DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(6).Value = ""

                                    End If

                                End If


                            Else
                                '####################################################################################
                                Dim ppp() As String = T4.Split(";")

                                ' With several inflowing channels the contributions must be added:
                                ' each upstream channel is added once per pass to the inflow values
                                ' reset above, so the sums move one junction per pass.
                                For pg = 0 To UBound(ppp)
                                    ' For a row fed by several channels, each name in its list is
                                    ' handled separately, and only the entry equal to the channel
                                    ' ending here is processed.
                                    If ppp(pg) = pocinje_u_Ovom_Oknu Then


                                        If DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(2).Value = DataGridView1.Rows(D1 - 1).Cells(1).Value Then

                                            'ovo može lijevo i desno

                                            If DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(6).Value = "" Then
                                                DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(6).Value = "0"
                                            End If

                                            For L1 = DataGridView1.Rows.Count - 1 - T3 To DataGridView1.Rows.Count - 1
                                                If DataGridView1.Rows(L1).Cells(0).Value = Lista_Prijevod_Hidraulika(98) Then

                                                    ' Column 7 normally holds "0" from the reset at the
                                                    ' start of the pass. The blank test covers a row
                                                    ' that was not reset.
                                                    If DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(7).Value = "" Then
                                                        DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(7).Value = 0
                                                    End If

                                                    ' Inflows add up. Upstream cumulative areas 4 and 6
                                                    ' give column 7 = 10, and with an own area of 2
                                                    ' column 8 becomes 12.
                                                    Dim H3 As Double = (CDbl(DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(7).Value) + CDbl(DataGridView1.Rows(D1 - 1).Cells(9).Value))
                                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(7).Value = H3.ToString


                                                    Dim H7 As Double = (CDbl(DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(5).Value) + CDbl(DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(7).Value))
                                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(8).Value = H7.ToString


                                                    ' The concentrated inflow is added in the same way,
                                                    ' and own plus inflow is stored in the _Lloyd_DAVISA
                                                    ' list.
                                                    Dim H8 As Double = (CDbl(Lista_Koncentrirani_dotok2(DataGridView1.Rows.Count - 1 - T3)) + CDbl(Lista_Protjecajne_površine_kanala2(D1 - 1)))

                                                    Lista_Koncentrirani_dotok2(DataGridView1.Rows.Count - 1 - T3) = H8.ToString

                                                    Dim H4 As Double = (CDbl(Lista_Koncentrirani_protok2(DataGridView1.Rows.Count - 1 - T3)) + CDbl(Lista_Koncentrirani_dotok2(DataGridView1.Rows.Count - 1 - T3)))

                                                    Lista_Koncentrirani_protok2_Lloyd_DAVISA(DataGridView1.Rows.Count - 1 - T3) = H4.ToString

                                                    '##########

                                                    Dim H81 As Double = (CDbl(Lista_Količina_dotoka2(DataGridView1.Rows.Count - 1 - T3)) + CDbl(Lista_Qs(D1 - 1)))

                                                    ' The flow inflow adds the upstream running flow
                                                    ' from Lista_Qs, and own plus inflow goes to
                                                    ' Lista_Količina_protoka2_Lloyd_DAVISA.
                                                    Lista_Količina_dotoka2(DataGridView1.Rows.Count - 1 - T3) = H81.ToString

                                                    Dim H5 As Double = (CDbl(Lista_Količina_protoka2(DataGridView1.Rows.Count - 1 - T3)) + CDbl(Lista_Količina_dotoka2(DataGridView1.Rows.Count - 1 - T3)))

                                                    Lista_Količina_protoka2_Lloyd_DAVISA(DataGridView1.Rows.Count - 1 - T3) = H5.ToString

                                                    Exit For
                                                End If
                                            Next

                                        Else
                                            ' When the shafts do not match, this name is removed
                                            ' from the row's list and the other names keep their
                                            ' order: "K2;K3" without K2 becomes "K3". A list
                                            ' reduced to one name is no longer reset at the start
                                            ' of later passes.
                                            Dim puta As Integer = 0
                                            Dim slovo_G As String = ""
                                            For gt = 0 To UBound(ppp)


                                                If ppp(pg) = ppp(gt) Then
                                                Else
                                                    If puta = 0 Then
                                                        slovo_G = ppp(gt)

                                                    Else

                                                        slovo_G = slovo_G & ";" & ppp(gt)
                                                    End If

                                                    puta = puta + 1
                                                End If
                                            Next

                                            DataGridView1.Rows(DataGridView1.Rows.Count - 1 - T3).Cells(6).Value = slovo_G

                                        End If
                                    End If
                                Next
                            End If
                        End If

                    Next


                End If

            Next


            '######### KRAJ PROGRAMA ZA PRODULJAVANJE ###########

            POCETAK_PRODULJAVANJA = 0
            KRAJ_PRODULJAVANJA = 0

            ' Running sums are rebuilt after the inflows changed. Because the last row of a block
            ' feeds the next channel, this rebuild is what lets totals travel one junction further
            ' on the next pass.
            For m = 0 To DataGridView1.Rows.Count - 1

                If DataGridView1.Rows(m).Cells(0).Value = Lista_Prijevod_Hidraulika(98) Then
                    'ovdje se nalazimo na redu spojne linije

                    KRAJ_PRODULJAVANJA = m - 1

                    For s = POCETAK_PRODULJAVANJA To KRAJ_PRODULJAVANJA
                        ' The first row of a channel copies column 8 to column 9, and its two
                        ' _Lloyd_ values (own plus inflow) start Lista_Protjecajne_površine_kanala2
                        ' and Lista_Qs.
                        If s = POCETAK_PRODULJAVANJA Then

                            DataGridView1.Rows(s).Cells(9).Value = DataGridView1.Rows(s).Cells(8).Value
                            Lista_Protjecajne_površine_kanala2(s) = Lista_Koncentrirani_protok2_Lloyd_DAVISA(s)
                            Lista_Qs(s) = Lista_Količina_protoka2_Lloyd_DAVISA(s)
                        Else

                            ' Each later row adds its own-plus-inflow value to the previous
                            ' running total. Column 8 values 2, 1.5 and 3 give column 9 values 2,
                            ' 3.5 and 6.5.
                            Dim cc9 As Double = CDbl(DataGridView1.Rows(s - 1).Cells(9).Value) + CDbl(DataGridView1.Rows(s).Cells(8).Value)
                            DataGridView1.Rows(s).Cells(9).Value = cc9.ToString

                            Dim c1234 As Double = CDbl(Lista_Protjecajne_površine_kanala2(s - 1)) + CDbl(Lista_Koncentrirani_protok2_Lloyd_DAVISA(s))
                            Lista_Protjecajne_površine_kanala2(s) = c1234.ToString

                            Dim c1235 As Double = CDbl(Lista_Qs(s - 1)) + CDbl(Lista_Količina_protoka2_Lloyd_DAVISA(s))
                            Lista_Qs(s) = c1235.ToString

                        End If

                    Next

                    ' As in the first totalling pass, the next block starts three rows after the
                    ' last section row.
                    POCETAK_PRODULJAVANJA = KRAJ_PRODULJAVANJA + 3

                End If

            Next

        Next


        ' Final flows are computed only for rows with column 14 set, which are the section rows.
        ' Connection and blank rows are left as they are.
        For m = 0 To DataGridView1.Rows.Count - 1

            If DataGridView1.Rows(m).Cells(14).Value <> "" Then

                Dim p1 As Double = Lista_Protjecajne_površine_kanala2(m)
                ' Column 10 is replaced by P / (i·A), where P is the running concentrated total, i
                ' the shared rain intensity H_INTENZITET_OB and A the cumulative area in column 9.
                ' With A = 0 this division gives an infinite or NaN value.
                Dim p2 = p1 / (H_INTENZITET_OB * CDbl(DataGridView1.Rows(m).Cells(9).Value))
                DataGridView1.Rows(m).Cells(10).Value = p2.ToString
                DataGridView1.Rows(m).Cells(13).Value = CDbl(Lista_Količina_protoka2_Lloyd_DAVISA(m))
                ' Because column 10 is P/(i·A), the product of column 9, column 10 and i equals P
                ' again. The else branch therefore gives column 14 = P·col11·col12 + Qs, and when
                ' tip_proracuna is 0 both factors are set to 1 and column 14 = P + Qs. Example: P
                ' = 50, factors 0.9 and 0.5 and Qs = 10 give 22.5 + 10 = 32.5.
                If tip_proracuna = 0 Then
                    DataGridView1.Rows(m).Cells(11).Value = "1"
                    DataGridView1.Rows(m).Cells(12).Value = "1"

                    Dim p5 As Double = p1
                    p5 = p5 + CDbl(Lista_Qs(m))
                    p5 = Math.Round(p5, 4)

                    DataGridView1.Rows(m).Cells(14).Value = p5.ToString
                Else
                    Dim p6 As Double = 1
                    ' Column 12 is recomputed from the final cumulative area, replacing the value
                    ' from the build stage.
                    If CDbl(DataGridView1.Rows(m).Cells(9).Value) > 1 Then
                        Dim pp1 As Double = H_N
                        Dim pp2 As Double = (1 / pp1)
                        Dim pp3 As Double = DataGridView1.Rows(m).Cells(9).Value
                        p6 = Math.Pow(pp3, pp2)
                        p6 = 1 / p6
                    End If

                    DataGridView1.Rows(m).Cells(12).Value = p6.ToString
                    Dim p7 As Double = CDbl(DataGridView1.Rows(m).Cells(9).Value) * CDbl(DataGridView1.Rows(m).Cells(10).Value) * CDbl(DataGridView1.Rows(m).Cells(11).Value) * CDbl(DataGridView1.Rows(m).Cells(12).Value) * H_INTENZITET_OB
                    p7 = p7 + CDbl(Lista_Qs(m))
                    p7 = Math.Round(p7, 4)

                    DataGridView1.Rows(m).Cells(14).Value = p7.ToString
                End If

                Dim iosu As Double
                ' Columns 5 and 7 to 12 are rounded to four decimals. Column 6 holds names, and
                ' columns 13 and 14 were already set above.
                For kv = 0 To 12

                    If kv = 5 Or kv > 6 Then


                        iosu = 0
                        If DataGridView1.Rows(m).Cells(kv).Value <> "" Then
                            ' The cell string is converted to Double implicitly under the current
                            ' culture.
                            iosu = DataGridView1.Rows(m).Cells(kv).Value
                            iosu = Math.Round(iosu, 4)
                            DataGridView1.Rows(m).Cells(kv).Value = iosu.ToString

                        End If

                    End If

                Next


            End If

        Next
        '***********************************************************
        POCETAK_PRODULJAVANJA = 0
        KRAJ_PRODULJAVANJA = 0

        ' Sizing goes channel block by channel block and row by row. The shared
        ' MINIMALNI_PROFIL_CIJEVI is the smallest diameter allowed for the next row, and within a
        ' block it never goes down.
        For m = 0 To DataGridView1.Rows.Count - 1

            If DataGridView1.Rows(m).Cells(0).Value = Lista_Prijevod_Hidraulika(98) Then
                'ovdje se nalazimo na redu spojne linije
                KRAJ_PRODULJAVANJA = m - 1

                ' With automatic sizing, each channel starts again from the initial minimum.
                If KORISITI_AUTOMATSKO_DIMENZIONIRANJE = 1 Then

                    MINIMALNI_PROFIL_CIJEVI = MINIMALNI_PROFIL_CIJEVI_POCETNI

                End If

                For s = POCETAK_PRODULJAVANJA To KRAJ_PRODULJAVANJA

                    If KORISITI_AUTOMATSKO_DIMENZIONIRANJE = 1 Then

                        ' For a row that has children, the minimum is raised to the largest column
                        ' 16 diameter on any row of those channels, as that column stands now.
                        ' Rows sized earlier in the grid therefore count with their new diameter.
                        If DataGridView1.Rows(s).Cells(6).Value <> "" Then

                            For kv3 = 0 To DataGridView1.Rows.Count - 1

                                If DataGridView1.Rows(kv3).Cells(0).Value <> "" Then

                                    Dim TTT11 As String = DataGridView1.Rows(s).Cells(6).Value

                                    If InStr(1, TTT11, ";", CompareMethod.Binary) = 0 Then

                                        If TTT11 = DataGridView1.Rows(kv3).Cells(0).Value Then


                                            If CDbl(DataGridView1.Rows(kv3).Cells(16).Value) > MINIMALNI_PROFIL_CIJEVI Then

                                                MINIMALNI_PROFIL_CIJEVI = CDbl(DataGridView1.Rows(kv3).Cells(16).Value)
                                            End If

                                        End If
                                    Else

                                        Dim ttt As String() = TTT11.Split(";")

                                        For kv4 = 0 To UBound(ttt)

                                            If ttt(kv4) = DataGridView1.Rows(kv3).Cells(0).Value Then

                                                If CDbl(DataGridView1.Rows(kv3).Cells(16).Value) > MINIMALNI_PROFIL_CIJEVI Then

                                                    MINIMALNI_PROFIL_CIJEVI = CDbl(DataGridView1.Rows(kv3).Cells(16).Value)
                                                End If

                                            End If
                                        Next

                                    End If

                                End If

                            Next

                        End If
                    End If

                    ' With automatic sizing off, the profile choice is skipped and the column 16
                    ' diameter taken from the drawing is used as is. index00 is also the point the
                    ' enlargement steps below jump back to.
                    If KORISITI_AUTOMATSKO_DIMENZIONIRANJE <> 1 Then GoTo index0w
index00:



                    ' The profile choice receives the current minimum, the pipe material, and
                    ' whether the pipe is specified by inner or outer diameter.
                    Dim MMPPoo As String = odaberi_profil_prvi_put(MINIMALNI_PROFIL_CIJEVI, Lista_MAT_cijevi_f2(s), Lista_ID_OD_cijevi_f2(s))

                    ' A "0" answer switches automatic sizing off for the rest of the run and shows
                    ' which minimum and which shafts failed. Column 16 keeps its previous value
                    ' and the row is computed with it. This also ends the jump loop, since the
                    ' enlargement steps require the flag.
                    If MMPPoo = "0" Then


                        KORISITI_AUTOMATSKO_DIMENZIONIRANJE = 0

                        Dim Naslov0 = "ElneVo - Upozorenje"
                        Dim Naslov01 = Lista_Prijevod_Hidraulika(99) & vbCrLf & Lista_Prijevod_Hidraulika(100) & MINIMALNI_PROFIL_CIJEVI.ToString & " mm !" & vbCrLf & Lista_Prijevod_Hidraulika(101) & DataGridView1.Rows(s).Cells(1).Value & " - " & DataGridView1.Rows(s).Cells(2).Value

                        MsgBox(Naslov01, , Naslov0)



                    Else
                        ' For pipes given by outer diameter, the wall is subtracted twice to get
                        ' the inner diameter stored in column 16: 315 with a 9.2 wall gives 296.6.
                        Dim MMP123 As String = vrati_debljinu_stjenke_cijevi(MMPPoo, Lista_MAT_cijevi_f2(s), Lista_ID_OD_cijevi_f2(s))

                        ' The wall is kept in GLOBAL_DEBLJINA_STJENKE so the enlargement steps
                        ' below can turn the inner diameter back into the outer one before adding
                        ' 1 mm.
                        GLOBAL_DEBLJINA_STJENKE = MMP123
                        Lista_debljina_stjenke_f2(s) = MMP123


                        If Lista_ID_OD_cijevi_f2(s) = "OD" Then
                            MMPPoo = (CDbl(MMPPoo) - 2 * CDbl(MMP123)).ToString

                        End If


                        DataGridView1.Rows(s).Cells(16).Value = MMPPoo

                    End If


index0w:
                    ' Units for the bisection: the slope in percent is multiplied by 10 and
                    ' divided by 1000, giving a fraction (0.5 % → 0.005). The diameter in mm and
                    ' the roughness are each divided by 1000.
                    Dim DPR1 As Double = CDbl(DataGridView1.Rows(s).Cells(15).Value) * 10

                    Dim DPR2 As Double = DataGridView1.Rows(s).Cells(16).Value

                    Dim DPR3 As Double = H_HRAPAVOST

                    ' The bisection searches for the full-pipe velocity between 0 and 10.
                    Dim pocetna_grana As Double = 0
                    Dim zavrsna_grana As Double = 10

                    Dim KUT1 As Double = 1
                    Dim broj_pok As Double = 1

                    DPR1 = DPR1 / 1000
                    DPR2 = DPR2 / 1000
                    DPR3 = DPR3 / 1000

                    broj_pok = 1

                    Dim Q2 As Double
                    Do


                        ' Once the residual is within 0.00001 the bounds stop changing and the
                        ' loop only counts on.
                        If Math.Abs(KUT1) > 0.00001 Then
                            Q2 = (pocetna_grana + zavrsna_grana) / 2

                            ' pivot2 is the Reynolds-type number v·D·10⁶/1.31 used in the
                            ' Colebrook term.
                            Dim P5 As Double = Q2 * DPR2

                            Dim pivot2 As Double = P5 * 1000000 / 1.31

                            ' pivot3 is the friction factor that velocity v needs to match slope
                            ' I, computed as 19.62·D·I/v², which is the Darcy–Weisbach relation
                            ' solved for the factor.
                            Dim pivot3 As Double = 19.62 * DPR2 * DPR1 / (Q2 ^ 2)



                            ' pivot4 is 10^(−1/(2√λ)) and pivot9 is 2.51/(Re√λ) + k/(3.71·D).
                            ' These are the two sides of the Colebrook equation after raising 10
                            ' to the power of each, so KUT1 is zero at the velocity that satisfies
                            ' both slope and friction.
                            Dim pivot4 As Double = 10 ^ (-1 / (2 * Math.Sqrt(pivot3)))

                            Dim pivot5 As Double = pivot2 * Math.Sqrt(pivot3)
                            Dim pivot6 As Double = 2.51 / pivot5
                            Dim pivot7 As Double = (DPR2) * 3.71
                            Dim pivot8 As Double = DPR3 / pivot7
                            Dim pivot9 As Double = pivot6 + pivot8

                            ' A negative residual moves the upper bound down to the midpoint and a
                            ' positive one moves the lower bound up; either way the interval
                            ' halves.
                            KUT1 = pivot4 - pivot9

                            'pozitivna i negativna pogreška

                            If KUT1 < 0 Then

                                zavrsna_grana = Q2
                                broj_pok = broj_pok + 1

                            End If

                            If KUT1 > 0 Then

                                pocetna_grana = Q2
                                broj_pok = broj_pok + 1

                            End If

                        Else

                        End If

                        ' The counter grows by 2 per unconverged step and by 1 after convergence.
                        ' The loop therefore makes at most about 50 halvings of the 10-wide
                        ' interval before the counter passes 100.
                        broj_pok = broj_pok + 1

                    Loop Until broj_pok > 100



                    ' Q3 is the full-pipe flow in l/s, v·D²·π/4·1000. For D = 0.3 m and v = 1.5
                    ' m/s: 0.0707 m² × 1.5 × 1000 ≈ 106.03.
                    Dim Q22 As Double = Math.Round(Q2, 3)

                    Dim Q3 As Double = Math.Round(Q22 * (DPR2 ^ 2) * 3.14159 * 1000 / 4, 3)

                    If KORISITI_AUTOMATSKO_DIMENZIONIRANJE = 1 Then

                        'povecaj profil za 1 mm
                        Dim jioi As Double = DataGridView1.Rows(s).Cells(14).Value
                        ' With automatic sizing, a section is enlarged when its design flow
                        ' exceeds 99 % of Qmax.
                        Dim u8 As Double = jioi / Q3
                        If u8 > 0.99 Then
                            If Lista_ID_OD_cijevi_f2(s) = "OD" Then

                                ' For pipes given by outer diameter, column 16 is first turned
                                ' back into the outer diameter (296.6 + 2·9.2 = 315). The new
                                ' minimum is then 316, so the next choice is a larger size.
                                Dim uyo1a As Double = CDbl(DataGridView1.Rows(s).Cells(16).Value) + 2 * CDbl(GLOBAL_DEBLJINA_STJENKE)
                                DataGridView1.Rows(s).Cells(16).Value = uyo1a.ToString

                            End If
                            ' The new minimum is the current diameter plus 1, and the row is sized
                            ' again from index00. This repeats until a profile passes both checks
                            ' or the profile choice returns "0".
                            Dim uyo1 As Double = CDbl(DataGridView1.Rows(s).Cells(16).Value) + 1
                            MINIMALNI_PROFIL_CIJEVI = uyo1

                            GoTo index00

                        End If
                    End If

                    ' Columns 17 and 18 take Qmax and Vmax of the full pipe.
                    DataGridView1.Rows(s).Cells(17).Value = Q3.ToString

                    DataGridView1.Rows(s).Cells(18).Value = Q22.ToString

                    Dim VV1 As Double = DataGridView1.Rows(s).Cells(14).Value
                    Dim VV2 As Double = Q3
                    ' Column 21 is the ratio of the design flow in column 14 to Qmax, rounded to
                    ' five decimals.
                    Dim odnos1 As Double = VV1 / VV2

                    odnos1 = Math.Round(odnos1, 5)
                    DataGridView1.Rows(s).Cells(21).Value = odnos1.ToString


                    Dim TR3 As Double = 0
                    Dim I1 As Integer = 1

                    ' The interval search stops at the first table point above the ratio. If no
                    ' point is above it, I1 ends at the last index and the last interval is used,
                    ' so a ratio beyond the table is extrapolated from that interval. ODNOS_Q must
                    ' be ascending.
                    For i11 = 0 To ODNOS_Q.Count - 2
                        If odnos1 < ODNOS_Q(i11 + 1) Then
                            I1 = i11 + 1

                            Exit For

                        End If

                        I1 = i11 + 1

                    Next

                    ' I1 can exceed the last index only when ODNOS_Q has fewer than two entries.
                    ' In that case the load warns and closes.
                    If I1 > ODNOS_Q.Count - 1 Then
                        Dim Naslov0 = "ElneVo - Upozorenje"
                        Dim Naslov01 = Lista_Prijevod_Hidraulika(102) & DataGridView1.Rows(s).Cells(0).Value & vbCrLf & Lista_Prijevod_Hidraulika(101) & DataGridView1.Rows(s).Cells(1).Value & " - " & DataGridView1.Rows(s).Cells(2).Value

                        MsgBox(Naslov01, , Naslov0)
                        Me.Close()
                        Exit Sub
                    End If

                    ' Linear interpolation between the table points around the ratio. With Q
                    ' points 0.4 and 0.5 mapping to H values 0.44 and 0.5, a ratio of 0.45 gives
                    ' 0.5 + (0.44 − 0.5)·0.05/0.1 = 0.47.
                    Dim AV1 As Object = ODNOS_Q(I1 - 1)
                    Dim AV2 As Object = ODNOS_Q(I1)
                    Dim AV3 As Object = ODNOS_H(I1 - 1)
                    Dim AV4 As Object = ODNOS_H(I1)

                    Dim Rez1 As Double = AV2 - odnos1
                    Dim Rez2 As Double = AV3 - AV4
                    Dim Rez3 As Double = AV2 - AV1

                    TR3 = AV4 + (Rez2 * Rez1 / Rez3)
                    TR3 = Math.Round(TR3, 5)

                    DataGridView1.Rows(s).Cells(22).Value = TR3.ToString

                    'Povecanje profila ako je u % > 80 % ili 90%
                    Dim jioi2 As Double = TR3 * 100

                    ' With automatic sizing, the section is also enlarged when the filling in
                    ' percent exceeds ISPUNJENOST_PROFILA, using the same steps as the flow check.
                    If KORISITI_AUTOMATSKO_DIMENZIONIRANJE = 1 Then

                        If jioi2 > ISPUNJENOST_PROFILA Then

                            If Lista_ID_OD_cijevi_f2(s) = "OD" Then

                                Dim uyo1a As Double = CDbl(DataGridView1.Rows(s).Cells(16).Value) + 2 * CDbl(GLOBAL_DEBLJINA_STJENKE)
                                DataGridView1.Rows(s).Cells(16).Value = uyo1a.ToString

                            End If

                            Dim uyo1 As Double = CDbl(DataGridView1.Rows(s).Cells(16).Value) + 1
                            MINIMALNI_PROFIL_CIJEVI = uyo1

                            GoTo index00

                        End If
                    End If

                    ' A filling above 100 % ends the whole load with a warning and closes the
                    ' form. With automatic sizing on and ISPUNJENOST_PROFILA at most 100, the
                    ' check above enlarges the pipe before this point is reached.
                    If jioi2 > 100 Then

                        Dim Naslov0 = "ElneVo - Upozorenje"
                        Dim Naslov01 = Lista_Prijevod_Hidraulika(102) & DataGridView1.Rows(s).Cells(0).Value & vbCrLf & Lista_Prijevod_Hidraulika(101) & DataGridView1.Rows(s).Cells(1).Value & " - " & DataGridView1.Rows(s).Cells(2).Value

                        MsgBox(Naslov01, , Naslov0)
                        Me.Close()
                        Exit Sub

                    End If


                    ' Column 19 holds the filling percent, rounded to three decimals.
                    jioi2 = Math.Round(jioi2, 3)
                    DataGridView1.Rows(s).Cells(19).Value = jioi2.ToString


                    ' Column 20 is the water depth in mm, the filling ratio times the diameter:
                    ' 0.47 × 0.3 m × 1000 = 141.
                    Dim vp1 = TR3 * DPR2 * 1000
                    vp1 = Math.Round(vp1, 3)
                    DataGridView1.Rows(s).Cells(20).Value = vp1.ToString

                    Dim I_O_QS As Object = TR3

                    Dim I_O_QS2 As Double = TR3

                    Dim ITERATOR4 As Integer = 1

                    ' The same search runs on ODNOS_H with the filling ratio, but its bounds come
                    ' from ODNOS_Q.Count. ODNOS_Q, ODNOS_H and ODNOS_V must therefore have equal
                    ' length.
                    For i_q = 0 To ODNOS_Q.Count - 2
                        If I_O_QS < ODNOS_H(i_q + 1) Then
                            ITERATOR4 = i_q + 1

                            Exit For

                        End If

                        ITERATOR4 = i_q + 1

                    Next

                    If ITERATOR4 > ODNOS_Q.Count - 1 Then
                        Dim Naslov0 = "ElneVo - Upozorenje"
                        Dim Naslov01 = Lista_Prijevod_Hidraulika(102) & DataGridView1.Rows(s).Cells(0).Value & vbCrLf & Lista_Prijevod_Hidraulika(101) & DataGridView1.Rows(s).Cells(1).Value & " - " & DataGridView1.Rows(s).Cells(2).Value

                        MsgBox(Naslov01, , Naslov0)
                        Me.Close()
                        Exit Sub
                    End If


                    Dim JJJ2 As Object = ODNOS_H(ITERATOR4 - 1)
                    Dim JJJ3 As Object = ODNOS_H(ITERATOR4)
                    Dim JJJ4 As Object = ODNOS_V(ITERATOR4 - 1)
                    Dim JJJ5 As Object = ODNOS_V(ITERATOR4)

                    Dim JJJ6 As Object = JJJ3 - I_O_QS
                    Dim JJJ7 As Object = JJJ4 - JJJ5
                    Dim JJJ8 As Object = JJJ3 - JJJ2

                    ' Interpolates the velocity ratio in ODNOS_V between the two ODNOS_H points
                    ' around the filling ratio, the same way as for the filling above.
                    I_O_QS2 = JJJ5 + ((JJJ7 * JJJ6) / JJJ8)

                    Dim IH1 As Double = Math.Round(I_O_QS2, 5)

                    DataGridView1.Rows(s).Cells(23).Value = IH1.ToString

                    ' The partial-filling velocity is the interpolated ratio times the full-pipe
                    ' velocity Q22.
                    Dim IH2 As Double = IH1 * Q22

                    IH2 = Math.Round(IH2, 5)
                    DataGridView1.Rows(s).Cells(24).Value = IH2.ToString

                    ' A zero filling forces both velocity columns to "0", whatever the tables give
                    ' at zero.
                    If DataGridView1.Rows(s).Cells(22).Value = "0" Then
                        DataGridView1.Rows(s).Cells(23).Value = "0"
                        DataGridView1.Rows(s).Cells(24).Value = "0"
                    End If

                Next

                POCETAK_PRODULJAVANJA = KRAJ_PRODULJAVANJA + 3

            End If
        Next

    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Computes the same full-pipe velocity and flow as the sizing stage of Form2_Load, rounded to
    ''' four decimals instead of three. The slope is only divided by 1000, so pad_Str is expected
    ''' ten times larger than a percent value, e.g. 5 for 0.5 %. Both arguments are converted from
    ''' strings under the current culture.
    ''' </summary>
    Sub racunanje_Qmax_i_Vmax(ByVal pad_Str As String, ByVal promjer_Str As String)

        Dim DPR1 As Double = pad_Str

        Dim DPR2 As Double = promjer_Str

        Dim DPR3 As Double = H_HRAPAVOST

        Dim pocetna_grana As Double = 0
        Dim zavrsna_grana As Double = 10

        Dim KUT1 As Double = 1
        Dim broj_pok As Double = 1

        DPR1 = DPR1 / 1000
        DPR2 = DPR2 / 1000
        DPR3 = DPR3 / 1000

        broj_pok = 1

        Dim Q2 As Double
        Do


            If Math.Abs(KUT1) > 0.00001 Then
                Q2 = (pocetna_grana + zavrsna_grana) / 2

                Dim P5 As Double = Q2 * DPR2

                Dim pivot2 As Double = P5 * 1000000 / 1.31

                Dim pivot3 As Double = 19.62 * DPR2 * DPR1 / (Q2 ^ 2)

                Dim pivot4 As Double = 10 ^ (-1 / (2 * Math.Sqrt(pivot3)))

                Dim pivot5 As Double = pivot2 * Math.Sqrt(pivot3)
                Dim pivot6 As Double = 2.51 / pivot5
                Dim pivot7 As Double = (DPR2) * 3.71
                Dim pivot8 As Double = DPR3 / pivot7
                Dim pivot9 As Double = pivot6 + pivot8

                KUT1 = pivot4 - pivot9

                'pozitivna i negativna pogreška

                If KUT1 < 0 Then

                    zavrsna_grana = Q2
                    broj_pok = broj_pok + 1

                End If

                If KUT1 > 0 Then

                    pocetna_grana = Q2
                    broj_pok = broj_pok + 1

                End If

            Else

            End If

            broj_pok = broj_pok + 1

        Loop Until broj_pok > 100

        Dim Q22 As Double = Math.Round(Q2, 4)

        Dim Q3 As Double = Math.Round(Q22 * (DPR2 ^ 2) * 3.14159 * 1000 / 4, 4)

    End Sub

    ''' <summary>
    ''' Draws the grid into model space as sheets. The user picks a point with a jig; then each
    ''' sheet gets 25 columns, each a header box with up to four translated labels over 35 data
    ''' cells of height 0.7, followed by the sheet frames and titles. All drawing happens in one
    ''' transaction committed at the end, after which the form closes.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As System.EventArgs) Handles Button2.Click


        ' Resets the shared PROMJENA_CELIJE flag before drawing.
        PROMJENA_CELIJE = 0

        ' From here on, any failing statement is skipped and execution continues with the next
        ' one. An out-of-range row or a missing translation therefore leaves gaps in the drawing
        ' instead of stopping it.
        On Error Resume Next

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim pnt4 As Point3d
        Dim pnt5 As Point3d

        ' The last grid index is RowCount − 1, and the highest data row drawn is the one before
        ' it.
        Dim centar_poprecni_broj As Integer = Me.DataGridView1.RowCount - 1

        Dim centar_uzduzni As Integer = centar_poprecni_broj - 1
        ' Only when that gives 0 is the grid scanned for three consecutive rows with an empty
        ' column 0, and the highest data row is then set from the position of such a run.
        If centar_uzduzni = 0 Then
            For RCT As Integer = 0 To centar_poprecni_broj
                If DataGridView1.Rows(RCT).Cells(0).Value Is Nothing And DataGridView1.Rows(RCT - 1).Cells(0).Value Is Nothing And DataGridView1.Rows(RCT - 2).Cells(0).Value Is Nothing Then
                    centar_uzduzni = RCT - 2
                End If
            Next
        End If
        ' Each sheet holds 35 rows. Up to index 35 one sheet is used; otherwise the count is
        ' rounded up, so 70 gives 2 sheets and 71 gives 3.
        Dim broj_zaglavlja As Double = 0

        Dim pivot8 As Integer = 0
        If centar_uzduzni < 36 Then
            broj_zaglavlja = 1
        Else
            pivot8 = centar_uzduzni Mod 35
            If pivot8 = 0 Then
                broj_zaglavlja = centar_uzduzni \ 35
            Else
                broj_zaglavlja = (centar_uzduzni \ 35) + 1
            End If
        End If
        ' The sheet count is also published in broj_zaglavlja_PUBLIC.
        broj_zaglavlja_PUBLIC = broj_zaglavlja

        ' The form is hidden so the drawing window is free for the point pick.
        Me.Hide()


        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Open the Block table record Model space for write
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' IDENTIFIKATOR_ISKOP is cleared before the jig runs. If it is still 0 afterwards, the
            ' pick is treated as cancelled: the transaction is dropped and the form closes without
            ' drawing.
            IDENTIFIKATOR_ISKOP = 0
            Dim pnt1_Public As Point3d
            Dim jig11 As New ISkop_DrawJig
            jig11.StartJig()
            If IDENTIFIKATOR_ISKOP = 0 Then

                acTrans.Dispose()
                Me.Close()
                Exit Sub

            End If

            ' The table origin is the point in VRATI_TOCKU_ISKOPA after the jig. The first header
            ' box starts 2.5 to the right of it and 0.5 below.
            pnt1_Public = VRATI_TOCKU_ISKOPA

            Dim pnt0 As New Point3d(pnt1_Public.X + 2.5, pnt1_Public.Y - 0.5, 0)


            ' One pass per sheet. PROFILI is a Double counting from 1.
            For PROFILI As Double = 1 To broj_zaglavlja


                For KTR As Integer = 0 To 24

                    Dim string_A1 As String = ""
                    Dim string_A2 As String = ""
                    Dim string_A3 As String = ""
                    Dim string_A4 As String = ""

                    ' The four label positions are centred 0.78 into the 1.56 box and spaced 0.35
                    ' apart vertically.
                    Dim pnt1_M As New Point3d(pnt0.X + 0.78, pnt0.Y - 0.35, 0)
                    Dim pnt2_M As New Point3d(pnt0.X + 0.78, pnt0.Y - 0.7, 0)
                    Dim pnt3_M As New Point3d(pnt0.X + 0.78, pnt0.Y - 1.05, 0)
                    Dim pnt4_M As New Point3d(pnt0.X + 0.78, pnt0.Y - 1.4, 0)

                    ' The labels follow a fixed pattern: column KTR uses translations 257 + 4·KTR
                    ' through 260 + 4·KTR, e.g. 261–264 for column 1.
                    If KTR = 0 Then
                        string_A1 = Lista_Prijevod_Hidraulika(257) '"Naziv HI"
                        string_A2 = Lista_Prijevod_Hidraulika(258) '"Nagib"
                        string_A3 = Lista_Prijevod_Hidraulika(259) '"Profil"
                        string_A4 = Lista_Prijevod_Hidraulika(260) '"Naziv ST"
                    End If
                    If KTR = 1 Then
                        string_A1 = Lista_Prijevod_Hidraulika(261) '"Qmax"
                        string_A2 = Lista_Prijevod_Hidraulika(262) '"Vmax"
                        string_A3 = Lista_Prijevod_Hidraulika(263) '"Hš"
                        string_A4 = Lista_Prijevod_Hidraulika(264) '"Hs"
                    End If
                    If KTR = 2 Then
                        string_A1 = Lista_Prijevod_Hidraulika(265) '"Qs"
                        string_A2 = Lista_Prijevod_Hidraulika(266) '"Hs/Hmax" 
                        string_A3 = Lista_Prijevod_Hidraulika(267) '"Vs/Vmax"
                        string_A4 = Lista_Prijevod_Hidraulika(268) '"Vs"
                    End If
                    If KTR = 3 Then
                        string_A1 = Lista_Prijevod_Hidraulika(269) '"Nagib"
                        string_A2 = Lista_Prijevod_Hidraulika(270) '"Profil"
                        string_A3 = Lista_Prijevod_Hidraulika(271) '"nizvodni Hš(ss)"
                        string_A4 = Lista_Prijevod_Hidraulika(272) '"Mjre"
                    End If
                    If KTR = 4 Then
                        string_A1 = Lista_Prijevod_Hidraulika(273) '"kruna ceVI mm"
                        string_A2 = Lista_Prijevod_Hidraulika(274) '"Nizvodni NA"
                        string_A3 = Lista_Prijevod_Hidraulika(275) '"kota terena"
                        string_A4 = Lista_Prijevod_Hidraulika(276) '"m"
                    End If
                    If KTR = 5 Then
                        string_A1 = Lista_Prijevod_Hidraulika(277) '"Ukupno"
                        string_A2 = Lista_Prijevod_Hidraulika(278) '"-"
                        string_A3 = Lista_Prijevod_Hidraulika(279) '"-"
                        string_A4 = Lista_Prijevod_Hidraulika(280) '"km"
                    End If
                    If KTR = 6 Then
                        string_A1 = Lista_Prijevod_Hidraulika(281) '"Duljina"
                        string_A2 = Lista_Prijevod_Hidraulika(282) '"Ukupna"
                        string_A3 = Lista_Prijevod_Hidraulika(283) '"Sliv"
                        string_A4 = Lista_Prijevod_Hidraulika(284) '"c"
                    End If
                    If KTR = 7 Then
                        string_A1 = Lista_Prijevod_Hidraulika(285) '"Lput"
                        string_A2 = Lista_Prijevod_Hidraulika(286) '"Ftot"
                        string_A3 = Lista_Prijevod_Hidraulika(287) '"Fkomp"
                        string_A4 = Lista_Prijevod_Hidraulika(288) '"U tlo"
                    End If
                    If KTR = 8 Then
                        string_A1 = Lista_Prijevod_Hidraulika(289) '"DN"
                        string_A2 = Lista_Prijevod_Hidraulika(290) '"Fkum"
                        string_A3 = Lista_Prijevod_Hidraulika(291) '"φ" 
                        string_A4 = Lista_Prijevod_Hidraulika(292) '"n"
                    End If
                    If KTR = 9 Then
                        string_A1 = Lista_Prijevod_Hidraulika(293) '"Qlj"
                        string_A2 = Lista_Prijevod_Hidraulika(294) '"Qt"
                        string_A3 = Lista_Prijevod_Hidraulika(295) '"Quk"
                        string_A4 = Lista_Prijevod_Hidraulika(296) ' "qsp"
                    End If
                    If KTR = 10 Then
                        string_A1 = Lista_Prijevod_Hidraulika(297) '"I"
                        string_A2 = Lista_Prijevod_Hidraulika(298) '"D"
                        string_A3 = Lista_Prijevod_Hidraulika(299) '"DN"
                        string_A4 = Lista_Prijevod_Hidraulika(300) '"L"
                    End If
                    If KTR = 11 Then
                        string_A1 = Lista_Prijevod_Hidraulika(301) '"1"
                        string_A2 = Lista_Prijevod_Hidraulika(302) '"2"
                        string_A3 = Lista_Prijevod_Hidraulika(303) '"3"
                        string_A4 = Lista_Prijevod_Hidraulika(304) '"1+3+L"
                    End If
                    If KTR = 12 Then
                        string_A1 = Lista_Prijevod_Hidraulika(305) '"A"
                        string_A2 = Lista_Prijevod_Hidraulika(306) '"Ap"
                        string_A3 = Lista_Prijevod_Hidraulika(307) '"-"
                        string_A4 = Lista_Prijevod_Hidraulika(308) '"-"
                    End If
                    If KTR = 13 Then
                        string_A1 = Lista_Prijevod_Hidraulika(309) '"4"
                        string_A2 = Lista_Prijevod_Hidraulika(310) '"-"
                        string_A3 = Lista_Prijevod_Hidraulika(311) '"6"
                        string_A4 = Lista_Prijevod_Hidraulika(312) '""
                    End If
                    If KTR = 14 Then
                        string_A1 = Lista_Prijevod_Hidraulika(313) '"Koncen"
                        string_A2 = Lista_Prijevod_Hidraulika(314) '"-"
                        string_A3 = Lista_Prijevod_Hidraulika(315) '"-"
                        string_A4 = Lista_Prijevod_Hidraulika(316) '"-"
                    End If
                    If KTR = 15 Then
                        string_A1 = Lista_Prijevod_Hidraulika(317) '"Proboj"
                        string_A2 = Lista_Prijevod_Hidraulika(318) '"∑Ap"
                        string_A3 = Lista_Prijevod_Hidraulika(319) '"O"
                        string_A4 = Lista_Prijevod_Hidraulika(320) '"I"
                    End If
                    If KTR = 16 Then
                        string_A1 = Lista_Prijevod_Hidraulika(321) '"Qp"
                        string_A2 = Lista_Prijevod_Hidraulika(322) '"∑Qp"
                        string_A3 = Lista_Prijevod_Hidraulika(323) '"Kolec. kanal"
                        string_A4 = Lista_Prijevod_Hidraulika(324) '"-"
                    End If
                    If KTR = 17 Then
                        string_A1 = Lista_Prijevod_Hidraulika(325) '"I"
                        string_A2 = Lista_Prijevod_Hidraulika(326) '"D"
                        string_A3 = Lista_Prijevod_Hidraulika(327) '"DN"
                        string_A4 = Lista_Prijevod_Hidraulika(328) '"n"
                    End If
                    If KTR = 18 Then
                        string_A1 = Lista_Prijevod_Hidraulika(329) '"Q"
                        string_A2 = Lista_Prijevod_Hidraulika(330) '"v"
                        string_A3 = Lista_Prijevod_Hidraulika(331) '"H%"
                        string_A4 = Lista_Prijevod_Hidraulika(332) '"Kota NA"
                    End If
                    If KTR = 19 Then
                        string_A1 = Lista_Prijevod_Hidraulika(333) '"Qs/Qp"
                        string_A2 = Lista_Prijevod_Hidraulika(334) '"Hs/Hmax"
                        string_A3 = Lista_Prijevod_Hidraulika(335) '"Vs/Vmax"
                        string_A4 = Lista_Prijevod_Hidraulika(336) '"Vs"
                    End If
                    If KTR = 20 Then
                        string_A1 = Lista_Prijevod_Hidraulika(337) '"LEGENDA"
                        string_A2 = Lista_Prijevod_Hidraulika(338) '"OZNAKE"
                        string_A3 = Lista_Prijevod_Hidraulika(339) '""
                        string_A4 = Lista_Prijevod_Hidraulika(340) '""
                    End If
                    If KTR = 21 Then
                        string_A1 = Lista_Prijevod_Hidraulika(341) '"nominalni profil"
                        string_A2 = Lista_Prijevod_Hidraulika(342) '"kota dna"
                        string_A3 = Lista_Prijevod_Hidraulika(343) '"geodetska viseina"
                        string_A4 = Lista_Prijevod_Hidraulika(344) '"duljina"
                    End If
                    If KTR = 22 Then
                        string_A1 = Lista_Prijevod_Hidraulika(345) '"q"
                        string_A2 = Lista_Prijevod_Hidraulika(346) '"koncentr. Dotok"
                        string_A3 = Lista_Prijevod_Hidraulika(347) '"površina sliva"
                        string_A4 = Lista_Prijevod_Hidraulika(348) '"komp prost."
                    End If
                    If KTR = 23 Then
                        string_A1 = Lista_Prijevod_Hidraulika(349) '"površ. bez odvod."
                        string_A2 = Lista_Prijevod_Hidraulika(350) '"povrs. s odvodnjom"
                        string_A3 = Lista_Prijevod_Hidraulika(351) '"Vrijeme koncen."
                        string_A4 = Lista_Prijevod_Hidraulika(352) '"intenzitet obor."
                    End If
                    If KTR = 24 Then
                        string_A1 = Lista_Prijevod_Hidraulika(353) '"hidraulički gradijent"
                        string_A2 = Lista_Prijevod_Hidraulika(354) '"n"
                        string_A3 = Lista_Prijevod_Hidraulika(355) '"PROFIL BUNARA"
                        string_A4 = Lista_Prijevod_Hidraulika(356)  '"PROMJER REŠETKE"
                    End If

                    ' Empty labels produce no text entity.
                    If string_A1 <> "" Then
                        Dim acDBText As DBText = New DBText
                        acDBText.SetDatabaseDefaults(acCurDb)
                        acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                        acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                        acDBText.AlignmentPoint = pnt1_M
                        acDBText.Rotation = 0
                        acDBText.Height = 0.2
                        acDBText.WidthFactor = 0.7
                        acDBText.TextString = string_A1
                        acBlkTblRec.AppendEntity(acDBText)
                        acTrans.AddNewlyCreatedDBObject(acDBText, True)
                    End If

                    If string_A2 <> "" Then
                        Dim acDBText As DBText = New DBText
                        acDBText.SetDatabaseDefaults(acCurDb)
                        acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                        acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                        acDBText.AlignmentPoint = pnt2_M
                        acDBText.Rotation = 0
                        acDBText.Height = 0.2
                        acDBText.WidthFactor = 0.7
                        acDBText.TextString = string_A2
                        acBlkTblRec.AppendEntity(acDBText)
                        acTrans.AddNewlyCreatedDBObject(acDBText, True)
                    End If

                    If string_A3 <> "" Then
                        Dim acDBText As DBText = New DBText
                        acDBText.SetDatabaseDefaults(acCurDb)
                        acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                        acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                        acDBText.AlignmentPoint = pnt3_M
                        acDBText.Rotation = 0
                        acDBText.Height = 0.2
                        acDBText.WidthFactor = 0.7
                        acDBText.TextString = string_A3
                        acBlkTblRec.AppendEntity(acDBText)
                        acTrans.AddNewlyCreatedDBObject(acDBText, True)
                    End If

                    If string_A4 <> "" Then
                        Dim acDBText As DBText = New DBText
                        acDBText.SetDatabaseDefaults(acCurDb)
                        acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                        acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                        acDBText.AlignmentPoint = pnt4_M
                        acDBText.Rotation = 0
                        acDBText.Height = 0.2
                        acDBText.WidthFactor = 0.7
                        acDBText.TextString = string_A4
                        acBlkTblRec.AppendEntity(acDBText)
                        acTrans.AddNewlyCreatedDBObject(acDBText, True)
                    End If

                    ' Each header box is a 1.56 square. 4.71238898 is 3π/2; with angle 0 giving
                    ' the top edge, the box's side edges run at this angle, below pnt0, where the
                    ' labels sit.
                    Dim pnt1 As Point3d = PolarPoint(pnt0, 0, 1.56)

                    Dim acLine As Line = New Line(pnt0, pnt1)
                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.Visible = True
                    acBlkTblRec.AppendEntity(acLine)
                    acTrans.AddNewlyCreatedDBObject(acLine, True)

                    Dim pnt2 As Point3d = PolarPoint(pnt0, 4.71238898, 1.56)

                    Dim acLine2 As Line = New Line(pnt0, pnt2)
                    acLine2.SetDatabaseDefaults(acCurDb)
                    acLine2.Visible = True
                    acBlkTblRec.AppendEntity(acLine2)
                    acTrans.AddNewlyCreatedDBObject(acLine2, True)

                    Dim pnt3 As Point3d = PolarPoint(pnt1, 4.71238898, 1.56)

                    Dim acLine3 As Line = New Line(pnt1, pnt3)
                    acLine3.SetDatabaseDefaults(acCurDb)
                    acLine3.Visible = True
                    acBlkTblRec.AppendEntity(acLine3)
                    acTrans.AddNewlyCreatedDBObject(acLine3, True)

                    Dim acLine7 As Line = New Line(pnt2, pnt3)
                    acLine7.SetDatabaseDefaults(acCurDb)
                    acLine7.Visible = True
                    acBlkTblRec.AppendEntity(acLine7)
                    acTrans.AddNewlyCreatedDBObject(acLine7, True)

                    Dim pnt1_6 As New Point3d(pnt3.X, pnt3.Y, 0)
                    Dim pnt2_6 As New Point3d(pnt2.X, pnt2.Y, 0)

                    ' Each column gets up to 35 data cells per sheet. The grid row is ISTT1 = ISK
                    ' + 35·(PROFILI − 1), so sheet 2 starts with row 35.
                    For ISK As Integer = 0 To 34
                        Dim ISTT1 As Integer = ISK + (PROFILI * 35) - 35

                        If ISTT1 > centar_uzduzni Then

                        Else


                            ' Each cell is 0.7 high, and pnt4 and pnt5 carry the cell's lower
                            ' corners into the next iteration.
                            Dim pnt3_6 As Point3d = PolarPoint(pnt1_6, 4.71238898, 0.7)
                            '*****
                            pnt4 = pnt3_6
                            '*****

                            Dim pnt4_6 As Point3d = PolarPoint(pnt2_6, 4.71238898, 0.7)
                            '*****
                            pnt5 = pnt4_6

                            Dim acLine6 As Line = New Line(pnt3_6, pnt3)
                            acLine6.SetDatabaseDefaults(acCurDb)
                            acLine6.Visible = True
                            acBlkTblRec.AppendEntity(acLine6)
                            acTrans.AddNewlyCreatedDBObject(acLine6, True)

                            Dim acLine8 As Line = New Line(pnt4_6, pnt2)
                            acLine8.SetDatabaseDefaults(acCurDb)
                            acLine8.Visible = True
                            acBlkTblRec.AppendEntity(acLine8)
                            acTrans.AddNewlyCreatedDBObject(acLine8, True)

                            Dim acLine9 As Line = New Line(pnt4_6, pnt3_6)
                            acLine9.SetDatabaseDefaults(acCurDb)
                            acLine9.Visible = True
                            acBlkTblRec.AppendEntity(acLine9)
                            acTrans.AddNewlyCreatedDBObject(acLine9, True)

                            ' Cell text is centred 0.78 to the right of pnt0 and 2.0 + 0.7·ISK
                            ' below it.
                            Dim pnt1_7 As New Point3d(pnt0.X + 0.78, pnt0.Y - 1.65 - 0.35 - (ISK * 0.7), 0)


                            ' Empty cells get their frame but no text.
                            If DataGridView1.Rows(ISTT1).Cells(KTR).Value = Nothing Then
                            Else
                                Dim A1 As String = DataGridView1.Rows(ISTT1).Cells(KTR).Value.ToString
                                Dim acDBText As DBText = New DBText
                                acDBText.SetDatabaseDefaults(acCurDb)
                                acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                                acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                                acDBText.AlignmentPoint = pnt1_7
                                acDBText.Rotation = 0
                                acDBText.Height = 0.2
                                acDBText.WidthFactor = 0.8
                                acDBText.TextString = A1


                                ' Connection rows are coloured with index 11, and column 19
                                ' (filling) with index 3.
                                If DataGridView1.Rows(ISTT1).Cells(0).Value = Lista_Prijevod_Hidraulika(98) Then
                                    acDBText.ColorIndex = 11
                                End If

                                If KTR = 19 Then
                                    acDBText.ColorIndex = 3

                                End If

                                If KTR = 24 Then
                                    ' Column 24 is coloured with index 1 when the velocity lies
                                    ' outside the range H_min_brzina to H_max_brzina.
                                    If DataGridView1.Rows(ISTT1).Cells(KTR).Value < H_min_brzina Or DataGridView1.Rows(ISTT1).Cells(KTR).Value > H_max_brzina Then
                                        acDBText.ColorIndex = 1
                                    End If

                                End If

                                acBlkTblRec.AppendEntity(acDBText)
                                acTrans.AddNewlyCreatedDBObject(acDBText, True)
                            End If

                        End If

                        ' For rows past the last data row the corners are not recomputed, so the
                        ' column stops growing downward.
                        pnt1_6 = New Point3d(pnt4.X, pnt4.Y, 0)
                        pnt2_6 = New Point3d(pnt5.X, pnt5.Y, 0)

                    Next

                    ' The next column starts at the top right corner of this header box, so 25
                    ' columns of 1.56 make the 39-wide table.
                    pnt0 = New Point3d(pnt1.X, pnt1.Y, 0)

                    ' After the last column, the origin jumps to the next sheet, 42 further right,
                    ' and this sheet's 42 × 29.7 outer frame is drawn.
                    If KTR = 24 Then
                        pnt0 = New Point3d(pnt1_Public.X + 2.5 + (42 * PROFILI), pnt1_Public.Y - 0.5, 0)

                        Dim pnt0_1 As New Point3d(pnt1_Public.X + (PROFILI * 42) - 42, pnt1_Public.Y, 0)
                        Dim pnt1_1 As Point3d = PolarPoint(pnt0_1, 0, 42)

                        Dim acLine11 As Line = New Line(pnt0_1, pnt1_1)
                        acLine11.SetDatabaseDefaults(acCurDb)
                        acLine11.Visible = True
                        acBlkTblRec.AppendEntity(acLine11)
                        acTrans.AddNewlyCreatedDBObject(acLine11, True)


                        Dim pnt3_1 As Point3d = PolarPoint(pnt0_1, 4.71238898, 29.7)

                        Dim acLine12 As Line = New Line(pnt0_1, pnt3_1)
                        acLine12.SetDatabaseDefaults(acCurDb)
                        acLine12.Visible = True
                        acBlkTblRec.AppendEntity(acLine12)
                        acTrans.AddNewlyCreatedDBObject(acLine12, True)

                        Dim pnt5_1 As Point3d = PolarPoint(pnt3_1, 0, 42)

                        Dim acLine13 As Line = New Line(pnt5_1, pnt3_1)
                        acLine13.SetDatabaseDefaults(acCurDb)
                        acLine13.Visible = True
                        acBlkTblRec.AppendEntity(acLine13)
                        acTrans.AddNewlyCreatedDBObject(acLine13, True)

                        Dim acLine15 As Line = New Line(pnt5_1, pnt1_1)
                        acLine15.SetDatabaseDefaults(acCurDb)
                        acLine15.Visible = True
                        acBlkTblRec.AppendEntity(acLine15)
                        acTrans.AddNewlyCreatedDBObject(acLine15, True)

                        'ZA KONTOLU

                        Dim pnt0_2 As New Point3d(pnt0_1.X + 2.5, pnt0_1.Y - 0.5, 0)
                        ' The inner frame is inset 2.5 and 0.5, like the table, and is 39 wide and
                        ' 28.7 high, so the table's top edge lies on it.
                        Dim pnt6_2 As Point3d = PolarPoint(pnt0_2, 0, 39)

                        Dim acLine14 As Line = New Line(pnt0_2, pnt6_2)
                        acLine14.SetDatabaseDefaults(acCurDb)
                        acLine14.Visible = True
                        acBlkTblRec.AppendEntity(acLine14)
                        acTrans.AddNewlyCreatedDBObject(acLine14, True)

                        Dim pnt7_3 As Point3d = PolarPoint(pnt0_2, 4.71238898, 28.7)

                        Dim acLine3_3 As Line = New Line(pnt0_2, pnt7_3)
                        acLine3_3.SetDatabaseDefaults(acCurDb)
                        acLine3_3.Visible = True
                        acBlkTblRec.AppendEntity(acLine3_3)
                        acTrans.AddNewlyCreatedDBObject(acLine3_3, True)

                        Dim pnt7_4 As Point3d = PolarPoint(pnt7_3, 0, 39)

                        Dim acLine3_4 As Line = New Line(pnt7_4, pnt7_3)
                        acLine3_4.SetDatabaseDefaults(acCurDb)
                        acLine3_4.Visible = True
                        acBlkTblRec.AppendEntity(acLine3_4)
                        acTrans.AddNewlyCreatedDBObject(acLine3_4, True)

                        Dim acLine4_4 As Line = New Line(pnt7_4, pnt6_2)
                        acLine4_4.SetDatabaseDefaults(acCurDb)
                        acLine4_4.Visible = True
                        acBlkTblRec.AppendEntity(acLine4_4)
                        acTrans.AddNewlyCreatedDBObject(acLine4_4, True)


                        ' Along the inner frame's lower edge go a title centred at 21, the sheet
                        ' number "k / n" right-aligned at 38, and translation 233 left-aligned at
                        ' 1.
                        Dim pnt9_5 As Point3d = PolarPoint(pnt7_3, 0, 21)

                        Dim acDBText As DBText = New DBText
                        acDBText.SetDatabaseDefaults(acCurDb)
                        acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                        acDBText.VerticalMode = TextVerticalMode.TextBottom
                        acDBText.AlignmentPoint = pnt9_5
                        acDBText.Height = 0.2
                        acDBText.WidthFactor = 0.8
                        acDBText.TextString = Lista_Prijevod_Hidraulika(231) '"HIDRAULIČKI GRADIJENT"
                        acBlkTblRec.AppendEntity(acDBText)
                        acTrans.AddNewlyCreatedDBObject(acDBText, True)

                        Dim pnt9_5_1 As Point3d = PolarPoint(pnt7_3, 0, 38)

                        Dim acDBText3 As DBText = New DBText
                        acDBText3.SetDatabaseDefaults(acCurDb)
                        acDBText3.HorizontalMode = TextHorizontalMode.TextRight
                        acDBText3.VerticalMode = TextVerticalMode.TextBottom
                        acDBText3.AlignmentPoint = pnt9_5_1
                        acDBText3.Height = 0.2
                        acDBText3.WidthFactor = 0.8
                        acDBText3.TextString = Lista_Prijevod_Hidraulika(232) & CStr(PROFILI) & " / " & CStr(broj_zaglavlja)
                        acBlkTblRec.AppendEntity(acDBText3)
                        acTrans.AddNewlyCreatedDBObject(acDBText3, True)

                        Dim pnt11_5 As Point3d = PolarPoint(pnt7_3, 0, 1)

                        Dim acDBText4 As DBText = New DBText
                        acDBText4.SetDatabaseDefaults(acCurDb)
                        acDBText4.HorizontalMode = TextHorizontalMode.TextLeft
                        acDBText4.VerticalMode = TextVerticalMode.TextBottom
                        acDBText4.AlignmentPoint = pnt11_5
                        acDBText4.Height = 0.2
                        acDBText4.WidthFactor = 0.8
                        acDBText4.TextString = Lista_Prijevod_Hidraulika(233) ' "PROFIL BUNARA"
                        acBlkTblRec.AppendEntity(acDBText4)
                        acTrans.AddNewlyCreatedDBObject(acDBText4, True)

                    End If

                Next


            Next


            ' The transaction is committed and disposed; the Using block then ends it again.
            acTrans.Commit()

            ' Dispose the transaction
            acTrans.Dispose()

        End Using

        Me.Close()

    End Sub

    ''' <summary>
    ''' Writes the sized diameters back into the drawing: first the xdata of every ElneVo pipe line,
    ''' then every "DN" pipe label. It relies on the _f2 lists that Form2_Load filled for this grid.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click

        ' The form is hidden during the update and shown again at the end, so the grid stays
        ' available.
        Me.Hide()

        ' Every field read from xdata starts as "0". The same variables are reused for all lines
        ' and texts below.
        Dim Ref_OIB As String = "0"
        Dim Ref_ESS_STIL As String = "0"
        Dim Ref_NAZIV_HIDRAULICKOG_DIJELA As String = "0"
        Dim Ref_STACIONAZA As String = "0"
        Dim Ref_DN_CIJEVI As String = "0"
        Dim Ref_DULJINA_DIONICE_M As String = "0"
        Dim Ref_PROTJECNA_POVRSINA_UKUPNO As String = "0"
        Dim Ref_PROTJECNA_POVRSINA_KOMPAKTNA As String = "0"
        Dim Ref_KOLICINA_PROTOKA_Q As String = "0"
        Dim Ref_FI As String = "0"
        Dim Ref_KONCENTRIRANI_DOTOK_Dq As String = "0"
        Dim Ref_INTENZITET_OBORINSKE_VODE_QUK As String = "0"
        Dim Ref_NAZIV_OKNA_UZVODNO As String = "0"
        Dim Ref_KOTA_TERENA_ULJEV As String = "0"
        Dim Ref_NAZIV_OKNA_NIZVODNO As String = "0"
        Dim Ref_UNUTARNJI_ID_DN_OD_CIJEVI As String = "0"
        Dim Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE As String = "0"
        Dim Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE As String = "0"
        Dim Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA As String = "0"
        Dim Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA As String = "0"
        Dim Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE As String = "0"
        Dim Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK As String = "0"
        Dim Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK As String = "0"
        Dim Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA As String = "0"
        Dim Ref_FAKTOR_ZAUZECA_PROFILA_FI As String = "0"
        Dim Ref_KOEFICIJENT_ODVODA_VODE_NIJ As String = "0"
        Dim Ref_PODATAK_27 As String = "0"
        Dim Ref_PODATAK_28 As String = "0"
        Dim Ref_DEBLJINA_STJENKE As String = "0"
        Dim Ref_ID_OD_CIJEVI As String = "0"

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acSSet As ObjectIdCollection
            acSSet = New ObjectIdCollection
            ' Selects only LINE entities that carry ElneVo xdata.
            Dim aFilterType() As TypedValue = New TypedValue(1) {}
            aFilterType.SetValue(New TypedValue(DxfCode.Start, "LINE"), 0)
            aFilterType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 1)
            Dim oFilter As SelectionFilter = New SelectionFilter(aFilterType)
            Dim MM As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim objResult As PromptSelectionResult = MM.SelectAll(oFilter)
            Dim siset As SelectionSet
            ' For any status other than OK the collection stays empty and nothing changes.
            If objResult.Status = PromptStatus.OK Then
                siset = objResult.Value()
                acSSet = New ObjectIdCollection(siset.GetObjectIds)
            End If

            For Each varElement As Object In acSSet


                ' Each line is opened for write because its xdata may be replaced below.
                Dim acEnt As Entity = acTrans.GetObject(varElement, OpenMode.ForWrite)

                Dim acRegAppTbl As RegAppTable
                ' The application name has to be registered before xdata under it can be set.
                ' After the first line the name already exists, and this step is skipped.
                acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                If Not acRegAppTbl.Has("ElneVo") Then
                    acRegAppTbl.UpgradeOpen()
                    Dim acRegAppTblRec As New RegAppTableRecord
                    acRegAppTblRec.Name = "ElneVo"
                    acRegAppTbl.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                End If


                If TypeOf acEnt Is Line Then
                    Dim acLine As Line = acEnt

                    ' Position 0 of the buffer is the application name, so fields are counted from
                    ' 1. Positions above 30 are ignored.
                    Dim JJ1 As Integer = 0

                    Dim acResBuf As ResultBuffer = acEnt.GetXDataForApplication("ElneVo")
                    ' The filter already requires ElneVo xdata. If it is missing anyway, the
                    ' transaction is dropped uncommitted, so edits to earlier lines are lost and
                    ' the form stays hidden.
                    If acResBuf Is Nothing Then
                        acRegAppTbl.Dispose()
                        acTrans.Dispose()
                        Exit Sub
                    End If

                    For Each acTypValue As TypedValue In acResBuf
                        If JJ1 = 1 Then Ref_OIB = acTypValue.Value.ToString
                        If JJ1 = 2 Then Ref_ESS_STIL = acTypValue.Value.ToString
                        If JJ1 = 3 Then Ref_NAZIV_HIDRAULICKOG_DIJELA = acTypValue.Value.ToString
                        If JJ1 = 4 Then Ref_STACIONAZA = acTypValue.Value.ToString
                        If JJ1 = 5 Then Ref_DN_CIJEVI = acTypValue.Value.ToString
                        If JJ1 = 6 Then Ref_DULJINA_DIONICE_M = acTypValue.Value.ToString
                        If JJ1 = 7 Then Ref_PROTJECNA_POVRSINA_UKUPNO = acTypValue.Value.ToString
                        If JJ1 = 8 Then Ref_PROTJECNA_POVRSINA_KOMPAKTNA = acTypValue.Value.ToString
                        If JJ1 = 9 Then Ref_KOLICINA_PROTOKA_Q = acTypValue.Value.ToString
                        If JJ1 = 10 Then Ref_FI = acTypValue.Value.ToString
                        If JJ1 = 11 Then Ref_KONCENTRIRANI_DOTOK_Dq = acTypValue.Value.ToString
                        If JJ1 = 12 Then Ref_INTENZITET_OBORINSKE_VODE_QUK = acTypValue.Value.ToString
                        If JJ1 = 13 Then Ref_NAZIV_OKNA_UZVODNO = acTypValue.Value.ToString
                        If JJ1 = 14 Then Ref_KOTA_TERENA_ULJEV = acTypValue.Value.ToString
                        If JJ1 = 15 Then Ref_NAZIV_OKNA_NIZVODNO = acTypValue.Value.ToString
                        If JJ1 = 16 Then Ref_UNUTARNJI_ID_DN_OD_CIJEVI = acTypValue.Value.ToString
                        If JJ1 = 17 Then Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE = acTypValue.Value.ToString
                        If JJ1 = 18 Then Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE = acTypValue.Value.ToString

                        If JJ1 = 19 Then Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA = acTypValue.Value.ToString
                        If JJ1 = 20 Then Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA = acTypValue.Value.ToString
                        If JJ1 = 21 Then Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE = acTypValue.Value.ToString
                        If JJ1 = 22 Then Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = acTypValue.Value.ToString
                        If JJ1 = 23 Then Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = acTypValue.Value.ToString
                        If JJ1 = 24 Then Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA = acTypValue.Value.ToString
                        If JJ1 = 25 Then Ref_FAKTOR_ZAUZECA_PROFILA_FI = acTypValue.Value.ToString
                        If JJ1 = 26 Then Ref_KOEFICIJENT_ODVODA_VODE_NIJ = acTypValue.Value.ToString


                        If JJ1 = 27 Then Ref_PODATAK_27 = acTypValue.Value.ToString
                        If JJ1 = 28 Then Ref_PODATAK_28 = acTypValue.Value.ToString
                        If JJ1 = 29 Then Ref_DEBLJINA_STJENKE = acTypValue.Value.ToString
                        If JJ1 = 30 Then Ref_ID_OD_CIJEVI = acTypValue.Value.ToString




                        JJ1 = JJ1 + 1
                    Next

                    ' In every field except Ref_OIB, decimal separators are changed to the current
                    ' culture's separator, using the same 0.6 test as the load. The rewritten
                    ' xdata below stores them that way.
                    Dim pokazaci As Double = 0.6

                    If Mid(pokazaci.ToString, 2, 1) = "." Then
                        Ref_ESS_STIL = Ref_ESS_STIL.Replace(",", ".")
                        Ref_NAZIV_HIDRAULICKOG_DIJELA = Ref_NAZIV_HIDRAULICKOG_DIJELA.Replace(",", ".")
                        Ref_STACIONAZA = Ref_STACIONAZA.Replace(",", ".")
                        Ref_DN_CIJEVI = Ref_DN_CIJEVI.Replace(",", ".")
                        Ref_DULJINA_DIONICE_M = Ref_DULJINA_DIONICE_M.Replace(",", ".")
                        Ref_PROTJECNA_POVRSINA_UKUPNO = Ref_PROTJECNA_POVRSINA_UKUPNO.Replace(",", ".")
                        Ref_PROTJECNA_POVRSINA_KOMPAKTNA = Ref_PROTJECNA_POVRSINA_KOMPAKTNA.Replace(",", ".")
                        Ref_KOLICINA_PROTOKA_Q = Ref_KOLICINA_PROTOKA_Q.Replace(",", ".")
                        Ref_FI = Ref_FI.Replace(",", ".")
                        Ref_KONCENTRIRANI_DOTOK_Dq = Ref_KONCENTRIRANI_DOTOK_Dq.Replace(",", ".")
                        Ref_INTENZITET_OBORINSKE_VODE_QUK = Ref_INTENZITET_OBORINSKE_VODE_QUK.Replace(",", ".")
                        Ref_NAZIV_OKNA_UZVODNO = Ref_NAZIV_OKNA_UZVODNO.Replace(",", ".")
                        Ref_KOTA_TERENA_ULJEV = Ref_KOTA_TERENA_ULJEV.Replace(",", ".")
                        Ref_NAZIV_OKNA_NIZVODNO = Ref_NAZIV_OKNA_NIZVODNO.Replace(",", ".")
                        Ref_UNUTARNJI_ID_DN_OD_CIJEVI = Ref_UNUTARNJI_ID_DN_OD_CIJEVI.Replace(",", ".")
                        Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE = Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE.Replace(",", ".")
                        Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE = Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE.Replace(",", ".")
                        Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA = Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA.Replace(",", ".")
                        Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA = Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA.Replace(",", ".")
                        Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE = Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE.Replace(",", ".")
                        Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK.Replace(",", ".")
                        Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK.Replace(",", ".")
                        Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA = Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA.Replace(",", ".")
                        Ref_FAKTOR_ZAUZECA_PROFILA_FI = Ref_FAKTOR_ZAUZECA_PROFILA_FI.Replace(",", ".")
                        Ref_KOEFICIJENT_ODVODA_VODE_NIJ = Ref_KOEFICIJENT_ODVODA_VODE_NIJ.Replace(",", ".")
                        Ref_PODATAK_27 = Ref_PODATAK_27.Replace(",", ".")
                        Ref_PODATAK_28 = Ref_PODATAK_28.Replace(",", ".")
                        Ref_DEBLJINA_STJENKE = Ref_DEBLJINA_STJENKE.Replace(",", ".")
                        Ref_ID_OD_CIJEVI = Ref_ID_OD_CIJEVI.Replace(",", ".")

                    End If

                    If Mid(pokazaci.ToString, 2, 1) = "," Then
                        Ref_ESS_STIL = Ref_ESS_STIL.Replace(".", ",")
                        Ref_NAZIV_HIDRAULICKOG_DIJELA = Ref_NAZIV_HIDRAULICKOG_DIJELA.Replace(".", ",")
                        Ref_STACIONAZA = Ref_STACIONAZA.Replace(".", ",")
                        Ref_DN_CIJEVI = Ref_DN_CIJEVI.Replace(".", ",")
                        Ref_DULJINA_DIONICE_M = Ref_DULJINA_DIONICE_M.Replace(".", ",")
                        Ref_PROTJECNA_POVRSINA_UKUPNO = Ref_PROTJECNA_POVRSINA_UKUPNO.Replace(".", ",")
                        Ref_PROTJECNA_POVRSINA_KOMPAKTNA = Ref_PROTJECNA_POVRSINA_KOMPAKTNA.Replace(".", ",")
                        Ref_KOLICINA_PROTOKA_Q = Ref_KOLICINA_PROTOKA_Q.Replace(".", ",")
                        Ref_FI = Ref_FI.Replace(".", ",")
                        Ref_KONCENTRIRANI_DOTOK_Dq = Ref_KONCENTRIRANI_DOTOK_Dq.Replace(".", ",")
                        Ref_INTENZITET_OBORINSKE_VODE_QUK = Ref_INTENZITET_OBORINSKE_VODE_QUK.Replace(".", ",")
                        Ref_NAZIV_OKNA_UZVODNO = Ref_NAZIV_OKNA_UZVODNO.Replace(".", ",")
                        Ref_KOTA_TERENA_ULJEV = Ref_KOTA_TERENA_ULJEV.Replace(".", ",")
                        Ref_NAZIV_OKNA_NIZVODNO = Ref_NAZIV_OKNA_NIZVODNO.Replace(".", ",")
                        Ref_UNUTARNJI_ID_DN_OD_CIJEVI = Ref_UNUTARNJI_ID_DN_OD_CIJEVI.Replace(".", ",")
                        Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE = Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE.Replace(".", ",")
                        Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE = Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE.Replace(".", ",")
                        Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA = Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA.Replace(".", ",")
                        Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA = Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA.Replace(".", ",")
                        Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE = Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE.Replace(".", ",")
                        Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK.Replace(".", ",")
                        Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK.Replace(".", ",")
                        Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA = Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA.Replace(".", ",")
                        Ref_FAKTOR_ZAUZECA_PROFILA_FI = Ref_FAKTOR_ZAUZECA_PROFILA_FI.Replace(".", ",")
                        Ref_KOEFICIJENT_ODVODA_VODE_NIJ = Ref_KOEFICIJENT_ODVODA_VODE_NIJ.Replace(".", ",")
                        Ref_PODATAK_27 = Ref_PODATAK_27.Replace(".", ",")
                        Ref_PODATAK_28 = Ref_PODATAK_28.Replace(".", ",")
                        Ref_DEBLJINA_STJENKE = Ref_DEBLJINA_STJENKE.Replace(".", ",")
                        Ref_ID_OD_CIJEVI = Ref_ID_OD_CIJEVI.Replace(".", ",")

                    End If

                    ' Only lines whose second field is "CIJEV" are changed.
                    If Ref_ESS_STIL = "CIJEV" Then


                        For xCIJ As Integer = 0 To DataGridView1.Rows.Count - 1

                            ' Column 16 is set only on section rows, and Lista_Oib_cijevi_f2 holds
                            ' the pipe id for each of them, so this match finds the row that sized
                            ' this pipe.
                            If DataGridView1.Rows(xCIJ).Cells(16).Value <> "" Then
                                If Ref_OIB = Lista_Oib_cijevi_f2(xCIJ) Then

                                    ' Field 5 (Ref_DN_CIJEVI) receives the diameter: inner for
                                    ' ID pipes, outer for OD pipes, e.g. 296.6 + 2·9.2 = 315.
                                    If Lista_ID_OD_cijevi_f2(xCIJ) = "ID" Then
                                        Ref_DN_CIJEVI = DataGridView1.Rows(xCIJ).Cells(16).Value
                                    Else
                                        Ref_DN_CIJEVI = (CDbl(DataGridView1.Rows(xCIJ).Cells(16).Value) + (2 * CDbl(Lista_debljina_stjenke_f2(xCIJ)))).ToString
                                    End If

                                    'OVDJE ide promjena dimenzija cijevi
                                    ' This is our array of values
                                    Dim myArray(30) As TypedValue
                                    ' The full 31-entry buffer is rebuilt in the order it was
                                    ' read. Apart from the separator change, only field 5
                                    ' (diameter), field 29 (wall) and field 30 (ID/OD) take new
                                    ' values from this form.
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 0)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_OIB), 1)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_ESS_STIL), 2)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_NAZIV_HIDRAULICKOG_DIJELA), 3)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_STACIONAZA), 4)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_DN_CIJEVI), 5)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_DULJINA_DIONICE_M), 6)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_PROTJECNA_POVRSINA_UKUPNO), 7)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_PROTJECNA_POVRSINA_KOMPAKTNA), 8)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_KOLICINA_PROTOKA_Q), 9)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_FI), 10)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_KONCENTRIRANI_DOTOK_Dq), 11)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_INTENZITET_OBORINSKE_VODE_QUK), 12)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_NAZIV_OKNA_UZVODNO), 13)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_KOTA_TERENA_ULJEV), 14)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_NAZIV_OKNA_NIZVODNO), 15)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_UNUTARNJI_ID_DN_OD_CIJEVI), 16)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE), 17)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE), 18)

                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA), 19)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA), 20)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE), 21)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK), 22)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK), 23)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA), 24)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_FAKTOR_ZAUZECA_PROFILA_FI), 25)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_KOEFICIJENT_ODVODA_VODE_NIJ), 26)

                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_PODATAK_27), 27)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_PODATAK_28), 28)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Lista_debljina_stjenke_f2(xCIJ)), 29)
                                    myArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Lista_ID_OD_cijevi_f2(xCIJ)), 30)


                                    ' We create our Xdata by passing the array to the 
                                    ' Result Buffer
                                    Dim rBuffer As ResultBuffer = New ResultBuffer(myArray)
                                    'We tell our transaction what Xdata to add and onto 
                                    'what entity
                                    acLine.XData = rBuffer

                                    ' A second application named by the pipe id is registered and
                                    ' given an entry holding the id. Setting XData with this
                                    ' buffer changes only that application's data, so the ElneVo
                                    ' buffer set just before it stays in place.
                                    Dim acRegAppTbl2 As RegAppTable
                                    acRegAppTbl2 = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                                    If Not acRegAppTbl2.Has(Ref_OIB) Then
                                        acRegAppTbl2.UpgradeOpen()
                                        Dim acRegAppTblRec2 As New RegAppTableRecord
                                        acRegAppTblRec2.Name = Ref_OIB
                                        acRegAppTbl2.Add(acRegAppTblRec2)
                                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec2, True)
                                    End If

                                    Dim Assocents(1) As TypedValue
                                    Assocents.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, Ref_OIB), 0)
                                    Assocents.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ref_OIB), 1)

                                    Dim Xdatabuff As ResultBuffer = New ResultBuffer(Assocents)
                                    acLine.XData = Xdatabuff

                                    ' The longitudinal-section drawing is updated with the pipe
                                    ' id, the line's layer, the new diameter, the ID/OD kind and
                                    ' the wall thickness.
                                    PROMJENA_DIMENZIJE_CIJEVI_U_UZDUZNOM_PRESJEKU(Ref_OIB, acLine.Layer, Ref_DN_CIJEVI, Lista_ID_OD_cijevi_f2(xCIJ), Lista_debljina_stjenke_f2(xCIJ))

                                End If
                            End If

                        Next

                    End If
                End If

            Next

            ' All line changes are committed together in this transaction.
            acTrans.Commit()
            acTrans.Dispose()

        End Using


        '*****************************************************

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' A second pass over the drawing updates the labels, in its own transaction after the
            ' line changes are committed.
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acRegAppTbl As RegAppTable
            acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

            If Not acRegAppTbl.Has("ElneVo") Then
                acRegAppTbl.UpgradeOpen()
                Dim acRegAppTblRec As New RegAppTableRecord
                acRegAppTblRec.Name = "ElneVo"
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If

            Dim acSSet As ObjectIdCollection
            acSSet = New ObjectIdCollection
            ' Selects LINE or TEXT entities with ElneVo xdata. Only texts with style "TEKST
            ' CIJEVI" and field 3 equal to "DN" are changed.
            Dim aFilterType() As TypedValue = New TypedValue(4) {}
            aFilterType.SetValue(New TypedValue(DxfCode.Operator, "<or"), 0)
            aFilterType.SetValue(New TypedValue(DxfCode.Start, "LINE"), 1)
            aFilterType.SetValue(New TypedValue(DxfCode.Start, "Text,"), 2)
            aFilterType.SetValue(New TypedValue(DxfCode.Operator, "or>"), 3)
            aFilterType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 4)
            Dim oFilter As SelectionFilter = New SelectionFilter(aFilterType)
            Dim MM As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim objResult As PromptSelectionResult = MM.SelectAll(oFilter)
            Dim siset As SelectionSet
            If objResult.Status = PromptStatus.OK Then
                siset = objResult.Value()
                acSSet = New ObjectIdCollection(siset.GetObjectIds)
            End If


            For Each varElement As Object In acSSet

                ' Entities are opened for write because a label's text may change.
                Dim acLine As Entity = acTrans.GetObject(varElement, OpenMode.ForWrite)
                Dim bb As ResultBuffer = acLine.GetXDataForApplication("ElneVo")
                ' As in the first pass, a missing buffer ends the method without committing this
                ' transaction. The line changes stay committed, but the form is not shown again.
                If bb Is Nothing Then
                    acRegAppTbl.Dispose()
                    acTrans.Dispose()
                    Exit Sub
                End If

                ' Fields are read by position, as in the first pass.
                Dim JJ1 As Integer = 0
                For Each acTypValue As TypedValue In bb
                    If JJ1 = 1 Then Ref_OIB = acTypValue.Value.ToString
                    If JJ1 = 2 Then Ref_ESS_STIL = acTypValue.Value.ToString
                    If JJ1 = 3 Then Ref_NAZIV_HIDRAULICKOG_DIJELA = acTypValue.Value.ToString
                    If JJ1 = 4 Then Ref_STACIONAZA = acTypValue.Value.ToString
                    If JJ1 = 5 Then Ref_DN_CIJEVI = acTypValue.Value.ToString
                    If JJ1 = 6 Then Ref_DULJINA_DIONICE_M = acTypValue.Value.ToString
                    If JJ1 = 7 Then Ref_PROTJECNA_POVRSINA_UKUPNO = acTypValue.Value.ToString
                    If JJ1 = 8 Then Ref_PROTJECNA_POVRSINA_KOMPAKTNA = acTypValue.Value.ToString
                    If JJ1 = 9 Then Ref_KOLICINA_PROTOKA_Q = acTypValue.Value.ToString
                    If JJ1 = 10 Then Ref_FI = acTypValue.Value.ToString
                    If JJ1 = 11 Then Ref_KONCENTRIRANI_DOTOK_Dq = acTypValue.Value.ToString
                    If JJ1 = 12 Then Ref_INTENZITET_OBORINSKE_VODE_QUK = acTypValue.Value.ToString
                    If JJ1 = 13 Then Ref_NAZIV_OKNA_UZVODNO = acTypValue.Value.ToString
                    If JJ1 = 14 Then Ref_KOTA_TERENA_ULJEV = acTypValue.Value.ToString
                    If JJ1 = 15 Then Ref_NAZIV_OKNA_NIZVODNO = acTypValue.Value.ToString
                    If JJ1 = 16 Then Ref_UNUTARNJI_ID_DN_OD_CIJEVI = acTypValue.Value.ToString
                    If JJ1 = 17 Then Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE = acTypValue.Value.ToString
                    If JJ1 = 18 Then Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE = acTypValue.Value.ToString

                    If JJ1 = 19 Then Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA = acTypValue.Value.ToString
                    If JJ1 = 20 Then Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA = acTypValue.Value.ToString
                    If JJ1 = 21 Then Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE = acTypValue.Value.ToString
                    If JJ1 = 22 Then Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = acTypValue.Value.ToString
                    If JJ1 = 23 Then Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = acTypValue.Value.ToString
                    If JJ1 = 24 Then Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA = acTypValue.Value.ToString
                    If JJ1 = 25 Then Ref_FAKTOR_ZAUZECA_PROFILA_FI = acTypValue.Value.ToString
                    If JJ1 = 26 Then Ref_KOEFICIJENT_ODVODA_VODE_NIJ = acTypValue.Value.ToString



                    '**********
                    If JJ1 = 27 Then Ref_PODATAK_27 = acTypValue.Value.ToString
                    If JJ1 = 28 Then Ref_PODATAK_28 = acTypValue.Value.ToString
                    If JJ1 = 29 Then Ref_DEBLJINA_STJENKE = acTypValue.Value.ToString
                    If JJ1 = 30 Then Ref_ID_OD_CIJEVI = acTypValue.Value.ToString

                    JJ1 = JJ1 + 1
                Next

                Dim pokazaci As Double = 0.6

                If Mid(pokazaci.ToString, 2, 1) = "." Then
                    Ref_ESS_STIL = Ref_ESS_STIL.Replace(",", ".")
                    Ref_NAZIV_HIDRAULICKOG_DIJELA = Ref_NAZIV_HIDRAULICKOG_DIJELA.Replace(",", ".")
                    Ref_STACIONAZA = Ref_STACIONAZA.Replace(",", ".")
                    Ref_DN_CIJEVI = Ref_DN_CIJEVI.Replace(",", ".")
                    Ref_DULJINA_DIONICE_M = Ref_DULJINA_DIONICE_M.Replace(",", ".")
                    Ref_PROTJECNA_POVRSINA_UKUPNO = Ref_PROTJECNA_POVRSINA_UKUPNO.Replace(",", ".")
                    Ref_PROTJECNA_POVRSINA_KOMPAKTNA = Ref_PROTJECNA_POVRSINA_KOMPAKTNA.Replace(",", ".")
                    Ref_KOLICINA_PROTOKA_Q = Ref_KOLICINA_PROTOKA_Q.Replace(",", ".")
                    Ref_FI = Ref_FI.Replace(",", ".")
                    Ref_KONCENTRIRANI_DOTOK_Dq = Ref_KONCENTRIRANI_DOTOK_Dq.Replace(",", ".")
                    Ref_INTENZITET_OBORINSKE_VODE_QUK = Ref_INTENZITET_OBORINSKE_VODE_QUK.Replace(",", ".")
                    Ref_NAZIV_OKNA_UZVODNO = Ref_NAZIV_OKNA_UZVODNO.Replace(",", ".")
                    Ref_KOTA_TERENA_ULJEV = Ref_KOTA_TERENA_ULJEV.Replace(",", ".")
                    Ref_NAZIV_OKNA_NIZVODNO = Ref_NAZIV_OKNA_NIZVODNO.Replace(",", ".")
                    Ref_UNUTARNJI_ID_DN_OD_CIJEVI = Ref_UNUTARNJI_ID_DN_OD_CIJEVI.Replace(",", ".")
                    Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE = Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE.Replace(",", ".")
                    Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE = Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE.Replace(",", ".")
                    Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA = Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA.Replace(",", ".")
                    Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA = Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA.Replace(",", ".")
                    Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE = Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE.Replace(",", ".")
                    Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK.Replace(",", ".")
                    Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK.Replace(",", ".")
                    Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA = Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA.Replace(",", ".")
                    Ref_FAKTOR_ZAUZECA_PROFILA_FI = Ref_FAKTOR_ZAUZECA_PROFILA_FI.Replace(",", ".")
                    Ref_KOEFICIJENT_ODVODA_VODE_NIJ = Ref_KOEFICIJENT_ODVODA_VODE_NIJ.Replace(",", ".")
                    Ref_PODATAK_27 = Ref_PODATAK_27.Replace(",", ".")
                    Ref_PODATAK_28 = Ref_PODATAK_28.Replace(",", ".")
                    Ref_DEBLJINA_STJENKE = Ref_DEBLJINA_STJENKE.Replace(",", ".")
                    Ref_ID_OD_CIJEVI = Ref_ID_OD_CIJEVI.Replace(",", ".")

                End If

                If Mid(pokazaci.ToString, 2, 1) = "," Then
                    Ref_ESS_STIL = Ref_ESS_STIL.Replace(".", ",")
                    Ref_NAZIV_HIDRAULICKOG_DIJELA = Ref_NAZIV_HIDRAULICKOG_DIJELA.Replace(".", ",")
                    Ref_STACIONAZA = Ref_STACIONAZA.Replace(".", ",")
                    Ref_DN_CIJEVI = Ref_DN_CIJEVI.Replace(".", ",")
                    Ref_DULJINA_DIONICE_M = Ref_DULJINA_DIONICE_M.Replace(".", ",")
                    Ref_PROTJECNA_POVRSINA_UKUPNO = Ref_PROTJECNA_POVRSINA_UKUPNO.Replace(".", ",")
                    Ref_PROTJECNA_POVRSINA_KOMPAKTNA = Ref_PROTJECNA_POVRSINA_KOMPAKTNA.Replace(".", ",")
                    Ref_KOLICINA_PROTOKA_Q = Ref_KOLICINA_PROTOKA_Q.Replace(".", ",")
                    Ref_FI = Ref_FI.Replace(".", ",")
                    Ref_KONCENTRIRANI_DOTOK_Dq = Ref_KONCENTRIRANI_DOTOK_Dq.Replace(".", ",")
                    Ref_INTENZITET_OBORINSKE_VODE_QUK = Ref_INTENZITET_OBORINSKE_VODE_QUK.Replace(".", ",")
                    Ref_NAZIV_OKNA_UZVODNO = Ref_NAZIV_OKNA_UZVODNO.Replace(".", ",")
                    Ref_KOTA_TERENA_ULJEV = Ref_KOTA_TERENA_ULJEV.Replace(".", ",")
                    Ref_NAZIV_OKNA_NIZVODNO = Ref_NAZIV_OKNA_NIZVODNO.Replace(".", ",")
                    Ref_UNUTARNJI_ID_DN_OD_CIJEVI = Ref_UNUTARNJI_ID_DN_OD_CIJEVI.Replace(".", ",")
                    Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE = Ref_VISINA_CIJEVI_OD_DNA_OKNA_ZA_OBJE.Replace(".", ",")
                    Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE = Ref_VISINA_NULTE_PIEZOMETRIJSKE_LINIJE_ZA_OBJE.Replace(".", ",")
                    Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA = Ref_NULTO_VRIJEME_KONCENTRACIJE_U_Tz_IZLAZNOG_KRAJA.Replace(".", ",")
                    Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA = Ref_NULTA_JEDNOLIKA_KOLICINE_PROTOKA_Qt_IZLAZNOG_KRAJA.Replace(".", ",")
                    Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE = Ref_NULTI_INTENZITET_KOLICINE_Quk_OBORINSKE_VODE.Replace(".", ",")
                    Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = Ref_ULAZNO_OKNO_POSTOJECEG_KANALA_ZA_PRIKLJUCAK.Replace(".", ",")
                    Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK = Ref_NAZIV_CIJEVI_i_DN_POSTOJECEG_KANALA_ZA_PRIKLJUCAK.Replace(".", ",")
                    Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA = Ref_BROJ_PRIKLJUCENIH_GRANA_Z_POSTOJECEG_KANALA.Replace(".", ",")
                    Ref_FAKTOR_ZAUZECA_PROFILA_FI = Ref_FAKTOR_ZAUZECA_PROFILA_FI.Replace(".", ",")
                    Ref_KOEFICIJENT_ODVODA_VODE_NIJ = Ref_KOEFICIJENT_ODVODA_VODE_NIJ.Replace(".", ",")
                    Ref_PODATAK_27 = Ref_PODATAK_27.Replace(".", ",")
                    Ref_PODATAK_28 = Ref_PODATAK_28.Replace(".", ",")
                    Ref_DEBLJINA_STJENKE = Ref_DEBLJINA_STJENKE.Replace(".", ",")
                    Ref_ID_OD_CIJEVI = Ref_ID_OD_CIJEVI.Replace(".", ",")

                End If

                ' Only items of style "TEKST CIJEVI" whose id matches a sized row and whose field
                ' 3 is "DN" are relabelled.
                If Ref_ESS_STIL = "TEKST CIJEVI" Then

                    For xCIJ As Integer = 0 To DataGridView1.Rows.Count - 1

                        If DataGridView1.Rows(xCIJ).Cells(16).Value <> "" Then
                            If Ref_OIB = Lista_Oib_cijevi_f2(xCIJ) Then
                                If Ref_NAZIV_HIDRAULICKOG_DIJELA = "DN" Then
                                    If Lista_ID_OD_cijevi_f2(xCIJ) = "ID" Then
                                        Ref_DN_CIJEVI = DataGridView1.Rows(xCIJ).Cells(16).Value
                                    Else
                                        Ref_DN_CIJEVI = (CDbl(DataGridView1.Rows(xCIJ).Cells(16).Value) + (2 * CDbl(Lista_debljina_stjenke_f2(xCIJ)))).ToString
                                    End If

                                    ' Only DBText entities are changed; a line carrying this style
                                    ' keeps its data.
                                    If TypeOf acLine Is DBText Then
                                        Dim acMText As DBText = acLine
                                        ' The label becomes "DN" plus the same diameter written
                                        ' into the line xdata, e.g. "DN315" for an outer-diameter
                                        ' pipe with inner diameter 296.6 and wall 9.2.
                                        acMText.TextString = "DN" & Ref_DN_CIJEVI.ToString
                                    End If
                                End If
                            End If
                        End If

                    Next


                End If

            Next

            acTrans.Commit()
            acTrans.Dispose()
        End Using

        ' The form is shown again with the grid unchanged.
        MyBase.Show()

    End Sub

    ''' <summary>
    ''' Sets localized captions from Lista_Prijevod_Hidraulika, then centres the form on the screen
    ''' named by screen_device. If no screen has that name, the position is left as it is.
    ''' </summary>
    Private Sub Form2_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown

        Me.Text = Lista_Prijevod_Hidraulika(55) '"HIDRAULIKA I RELACIJE (3/3) - Oborinske vode prema Lloyd - Davis metodi, dimenzioniranje cijevi prema Prandtl - Colebrook"

        Button1.Text = Lista_Prijevod_Hidraulika(16) '"Zatvori"

        Button2.Text = Lista_Prijevod_Hidraulika(54) '"Ispiši na crtež"

        Button3.Text = Lista_Prijevod_Hidraulika(56) '"Izmjeni crtež prema predloženim profilima cijevi"


        ' The column captions follow the column indexes that Form2_Load writes to.
        DataGridView1.Columns(0).HeaderText = Lista_Prijevod_Hidraulika(58)  '"Naziv kanala"
        DataGridView1.Columns(1).HeaderText = Lista_Prijevod_Hidraulika(59)  '"Uljevno okno"
        DataGridView1.Columns(2).HeaderText = Lista_Prijevod_Hidraulika(60)  '"Izljevno okno"
        DataGridView1.Columns(3).HeaderText = Lista_Prijevod_Hidraulika(61)  '"Duljina dionice [m]"
        DataGridView1.Columns(4).HeaderText = Lista_Prijevod_Hidraulika(247)
        DataGridView1.Columns(5).HeaderText = Lista_Prijevod_Hidraulika(248)
        DataGridView1.Columns(6).HeaderText = Lista_Prijevod_Hidraulika(75)  '"Naziv kanala koji dotiče"
        DataGridView1.Columns(7).HeaderText = Lista_Prijevod_Hidraulika(249)
        DataGridView1.Columns(8).HeaderText = Lista_Prijevod_Hidraulika(250)
        DataGridView1.Columns(9).HeaderText = Lista_Prijevod_Hidraulika(251)
        DataGridView1.Columns(10).HeaderText = Lista_Prijevod_Hidraulika(252)
        DataGridView1.Columns(11).HeaderText = Lista_Prijevod_Hidraulika(253)
        DataGridView1.Columns(12).HeaderText = Lista_Prijevod_Hidraulika(254)
        DataGridView1.Columns(13).HeaderText = Lista_Prijevod_Hidraulika(255)
        DataGridView1.Columns(14).HeaderText = Lista_Prijevod_Hidraulika(256)  '"Količina protoka [l/s]"
        DataGridView1.Columns(15).HeaderText = Lista_Prijevod_Hidraulika(80)  '"Nagib cijevi u [%]"
        DataGridView1.Columns(16).HeaderText = Lista_Prijevod_Hidraulika(81)  '"Unutarnji promjer cijevi [mm]"
        DataGridView1.Columns(17).HeaderText = Lista_Prijevod_Hidraulika(82)  '"Qmax [l/s]"
        DataGridView1.Columns(18).HeaderText = Lista_Prijevod_Hidraulika(83)  '"Vmax [m/s]"
        DataGridView1.Columns(19).HeaderText = Lista_Prijevod_Hidraulika(84)  '"H [%]"
        DataGridView1.Columns(20).HeaderText = Lista_Prijevod_Hidraulika(85)  '"H [mm]"
        DataGridView1.Columns(21).HeaderText = Lista_Prijevod_Hidraulika(86)  '"Qs/Qmax"
        DataGridView1.Columns(22).HeaderText = Lista_Prijevod_Hidraulika(87)  '"Hs/Hmax"
        DataGridView1.Columns(23).HeaderText = Lista_Prijevod_Hidraulika(88)  '"Vs/Vmax"
        DataGridView1.Columns(24).HeaderText = Lista_Prijevod_Hidraulika(57)  '"Vs [l/s]"


        Dim myScreen As Screen
        For Each myScreen In Screen.AllScreens
            If myScreen.DeviceName.ToString = screen_device Then
                Me.StartPosition = FormStartPosition.Manual
                ' X and Y centre the form within the working area's size and are added to the
                ' screen's bounds origin.
                Dim Y = (myScreen.WorkingArea.Height / 2) - (Me.Height / 2)
                Dim X = (myScreen.WorkingArea.Width / 2) - (Me.Width / 2)
                Me.Location = myScreen.Bounds.Location + New Point(X, Y)
                Exit For
            End If
        Next

        ' Without the control box, the form can only be left through its buttons.
        Me.ControlBox = False

    End Sub

End Class
