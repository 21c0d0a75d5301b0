Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry

''' <summary>The rules, branches and error paths of the plug-in's own code, each on the smallest drawing it needs.</summary>
Public Class PravilaTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CrtezTestHelpers.ZatvoriForme()
        Module1_h.frm_H.Dispose()
    End Sub

    ''' <summary>ElneVo xdata of a pipe: 1 id, 2 "CIJEV", 4 material, 5 DN, 8 slope, 25 fields, 29 wall, 30 ID/OD.</summary>
    Private Shared Function Cijev(oib As String, materijal As String, dn As String, polja As String, stijenka As String, id_od As String) As String()
        Dim x = Enumerable.Repeat("0", 31).ToArray()
        x(0) = "ElneVo" : x(1) = oib : x(2) = "CIJEV" : x(4) = materijal : x(5) = dn : x(8) = "1.0"
        x(25) = polja : x(29) = stijenka : x(30) = id_od
        Return x
    End Function

    Private Shared Sub Okno(db As Database, oib As String, kanal As String, ime As String)
        CrtezTestHelpers.Dodaj(db, New BlockReference With {.Name = "ESS_RO_OKNO"}, "ESS_KANAL_" & kanal, {"ElneVo", oib, "REVIZIJSKO OKNO", "0", "0", ime}, {oib, oib})
    End Sub

    Private Shared Function Krug(db As Database, ParamArray skupine As String()()) As Circle
        Return CrtezTestHelpers.Dodaj(db, New Circle(), "ESS_RO", skupine)
    End Function

    ''' <summary>Runs the command and the calculation with the given settings; returns Form2's rows.</summary>
    Private Shared Function Redovi(ispunjenost As Double, tip As Integer) As List(Of String())
        Module1_h.HIDRAULIKA()
        Module1_h.ISPUNJENOST_PROFILA = ispunjenost
        Module1_h.tip_proracuna = tip
        Module1_h.frm_H.Button2.PerformClick()
        Application.DoEvents()
        Dim f2 = Application.OpenForms.OfType(Of Form2)().Single()
        Dim rez = f2.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray()).ToList()
        CrtezTestHelpers.ZatvoriForme()
        Return rez
    End Function

    <Fact>
    Public Sub Lanac_kanala_obrnut_po_zastavici_a_susjedi_iz_zapisa()
        Dim db = CrtezTestHelpers.Novi()
        Krug(db, {"ElneVo_KANAL1", "R1;C1;R2;C2;R3"})
        ' No settings circle: not flipped, the stored order; the reversed variant gives the opposite.
        Assert.Equal("R1;C1;R2;C2;R3", Module1_h.oibovi_postojeceg_kanala("1"))
        Assert.Equal("R3;C2;R2;C1;R1", Module1_h.oibovi_postojeceg_kanala_obrnuto("1"))
        ' Flag "1" (item 3 of the settings) swaps both.
        Krug(db, {"ElneVo_KANAL_POSTAVKE_1", "A", "Oborinski", "1"})
        Assert.Equal("R3;C2;R2;C1;R1", Module1_h.oibovi_postojeceg_kanala("1"))
        Assert.Equal("R1;C1;R2;C2;R3", Module1_h.oibovi_postojeceg_kanala_obrnuto("1"))
        ' Neighbours follow the stored order whatever the flag; the ends have none.
        Assert.Equal("R1", Module1_h.oib_cijevi_prije("C1", "1"))
        Assert.Equal("R2", Module1_h.oib_cijevi_poslije("C1", "1"))
        Assert.Equal("0ElneVo0", Module1_h.oib_cijevi_prije("R1", "1"))
        Assert.Equal("0ElneVo0", Module1_h.oib_cijevi_poslije("R3", "1"))
    End Sub

    <Fact>
    Public Sub Lanac_koji_ne_izmjenjuje_R_i_C_javlja_477_i_prekida_punjenje()
        Module1_h.Lista_Prijevod_Hidraulika.Clear()
        Module1_h.Lista_Prijevod_Hidraulika.AddRange(IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Podaci/Prijevod_Hidraulika.txt")))
        Module1_h.frm_H = New Form_h1
        Dim db = CrtezTestHelpers.Novi()
        Okno(db, "R1", "1", "RO-1")
        Okno(db, "R2", "1", "RO-2")
        ' Root 1, then its child 3 (starting at R2 of channel 1), then channel 2 with two manholes in a row.
        Krug(db, {"ElneVo_KANAL", "1"}, {"ElneVo_KANAL_POSTAVKE_1", "Kolektor", "Oborinski", "0"}, {"ElneVo_KANAL1", "R1;C1;R2"})
        Krug(db, {"ElneVo_KANAL", "3"}, {"ElneVo_KANAL_POSTAVKE_3", "Ogranak", "Oborinski", "0"}, {"ElneVo_KANAL3", "R2;C3;R5"})
        Krug(db, {"ElneVo_KANAL", "2"}, {"ElneVo_KANAL_POSTAVKE_2", "Los", "Oborinski", "0"}, {"ElneVo_KANAL2", "R6;R7"})
        Dim poruka = CrtezTestHelpers.UzPoruku(AddressOf Module1_h.puni_formu1)
        Assert.Equal("ElneVo - Upozorenje" & vbLf & Module1_h.Lista_Prijevod_Hidraulika(477) & "2", poruka)
        ' The root was placed before the bad chain; the child would only be hung in the later passes.
        For Each stablo In {Module1_h.frm_H.TreeView1, Module1_h.frm_H.TreeView2}
            Assert.Equal("Kolektor", stablo.Nodes.Cast(Of TreeNode)().Single().Text)
            Assert.Empty(stablo.Nodes(0).Nodes)
        Next
    End Sub

    <Fact>
    Public Sub Kanal_bez_postavki_dobiva_zadane_a_spojeni_kanali_po_jedan_unos()
        Dim db = CrtezTestHelpers.Novi()
        Krug(db, {"ElneVo_KANAL", "3"})
        Krug(db, {"ElneVo_KANAL", "1;2"})
        Krug(db, {"ElneVo_KANAL_POSTAVKE_1", "Kolektor", "Oborinski", "0"})
        Module1_h.ispuni_LISTE_kanalima()
        Assert.Equal({"3", "1", "2"}, Module1_h.LISTA_BROJEVA)
        Assert.Equal({"Kanal_3", "Kolektor", "Kanal_2"}, Module1_h.LISTA_IMENA)
        Assert.Equal({"Mjesoviti", "Oborinski", "Mjesoviti"}, Module1_h.LISTA_TIPA)
        ' Channels 3 (alone) and 2 (joined) had no settings: each gets an invisible circle on ESS_RO holding the defaults.
        For Each n In {"3", "2"}
            Dim postavke = CrtezTestHelpers.Pronadji(Of Circle)(db, "ElneVo_KANAL_POSTAVKE_" & n)
            Assert.False(postavke.Visible)
            Assert.Equal("ESS_RO", postavke.Layer)
            Assert.Equal({"Kanal_" & n, "Mjesoviti", "0"}, postavke.GetXDataForApplication("ElneVo_KANAL_POSTAVKE_" & n).AsArray().Skip(1).Select(Function(t) CStr(t.Value)))
        Next
    End Sub

    <Fact>
    Public Sub Cijev_ID_i_OD_daju_unutarnji_DN_a_polje_25_bez_tocke_zareza_zadane_podatke()
        Dim db = CrtezTestHelpers.Novi()
        Dim polja = "0;0;0;Asfalt;0.90;0.30;40.5;Trava;0.4;0.20;12;Krov;1;0.10;15;0;0;2"
        CrtezTestHelpers.Dodaj(db, New Line(Point3d.Origin, New Point3d(30, 40, 0)), "ESS_KANAL_1", Cijev("C1", "BC", "300", polja, "65", "ID"), {"C1", "C1"})
        CrtezTestHelpers.Dodaj(db, New Line(Point3d.Origin, New Point3d(10, 0, 0)), "ESS_KANAL_1", Cijev("C2", "PP", "315", "0", "12", "OD"), {"C2", "C2"})
        Module1_h.ocitaj_podatke_CIJEV("C1", "ESS_KANAL_1")
        Assert.Equal({"300", "50", "BC", polja}, {Module1_h.GLOBAL_DN, Module1_h.GLOBAL_DULJINA_CIJEVI, Module1_h.GLOBAL_MATERIJAL_CIJEVI_C, Module1_h.GLOBAL_PODACI_PRORACUNA})
        ' OD: the stored outer size minus two walls, 315 - 2 * 12.
        Module1_h.ocitaj_podatke_CIJEV("C2", "ESS_KANAL_1")
        Assert.Equal({"291", "12", "OD"}, {Module1_h.GLOBAL_DN, Module1_h.GLOBAL_DEB_STJENKE_F2, Module1_h.GLOBAL_DN_ID_CIJEVI})
        Assert.Equal("0;0;0;Asfalt;0.90;0;0;Trava;0.4;0;0;Krov;1;0;0;0;0;0", Module1_h.GLOBAL_PODACI_PRORACUNA)
        ' C3, read after C2, stores nothing past field 25: no wall and no ID/OD, so its DN as stored.
        CrtezTestHelpers.Dodaj(db, New Line(Point3d.Origin, New Point3d(0, 8, 0)), "ESS_KANAL_1", Cijev("C3", "PVC", "250", "0", "7.3", "ID").Take(26).ToArray(), {"C3", "C3"})
        Module1_h.ocitaj_podatke_CIJEV("C3", "ESS_KANAL_1")
        Assert.Equal({"250", "0", "0"}, {Module1_h.GLOBAL_DN, Module1_h.GLOBAL_DEB_STJENKE_F2, Module1_h.GLOBAL_DN_ID_CIJEVI})
    End Sub

    <Fact>
    Public Sub Okno_bez_imena_ne_preuzima_ime_prethodnog_bloka()
        Dim db = CrtezTestHelpers.Novi()
        ' R1 is named; R2, read after it, stores only its id and type. A block still carrying R2's
        ' application comes before it with another id.
        Okno(db, "R1", "1", "RO-1")
        CrtezTestHelpers.Dodaj(db, New BlockReference With {.Name = "ESS_RO_OKNO"}, "ESS_KANAL_1", {"ElneVo", "R9", "REVIZIJSKO OKNO", "0", "0", "RO-9"}, {"R2", "R2"})
        CrtezTestHelpers.Dodaj(db, New BlockReference With {.Name = "ESS_RO_OKNO"}, "ESS_KANAL_1", {"ElneVo", "R2", "REVIZIJSKO OKNO"}, {"R2", "R2"})
        Module1_h.GLOBAL_NAZIV_OKNA = "0"
        Module1_h.ocitaj_podatke_ro("R2", "ESS_KANAL_1")
        Assert.Equal("0", Module1_h.GLOBAL_NAZIV_OKNA)
        Assert.Equal("0", Module1_h.SAZNAJ_IME_RO_A("R2", "1"))
    End Sub

    <Fact>
    Public Sub Automatsko_dimenzioniranje_povecava_iznad_99_posto_protoka_ili_zadane_ispunjenosti()
        CrtezTestHelpers.Otvori()
        ' tip 0: the flows are plain sums. Rows: 0-1 Ogranak B, 4-6 Kolektor A.
        Dim r = Redovi(100, 0)
        ' Ogranak B from RO-5 (C4, PP OD 0.9 %): 101.25 l/s is 0.993 of OD 315's 101.957 l/s (inner 291),
        ' so it goes to OD 400, inner 400 - 2 * 15.2.
        Assert.Equal("369.6", r(1)(16))
        ' Kolektor A from RO-3 (C2, PVC 300 at 1 %): 115.25 l/s is 0.988 of 116.632 l/s and fills 80.91 %: it stays.
        Assert.Equal({"300", "116.632", "0.98815", "80.91"}, {r(5)(16), r(5)(17), r(5)(21), r(5)(19)})
        ' With a limit of 80 % the same fill is too much: the next PVC profile.
        r = Redovi(80, 0)
        Assert.Equal("400", r(5)(16))
        Assert.True(r.Where(Function(red) red(19) <> "").All(Function(red) Val(red(19)) <= 80 And Val(red(21)) <= 0.99))
    End Sub

    <Fact>
    Public Sub Dva_kanala_u_isto_okno_zbrajaju_se_a_tip_0_daje_obican_zbroj()
        Dim db = CrtezTestHelpers.Otvori()
        ' Ogranak C (C6: 27 l/s from 0.2 ha, 3 l/s concentrated) also flows into RO-2 of Kolektor A;
        ' Ogranak D and E (C7, C8: 13.5 l/s from 0.1 ha each) both flow into RO-5 of Ogranak B.
        For Each k In {({"3", "R2", "0.2;27", "3"}), ({"4", "R5", "0.1;13.5", "0"}), ({"5", "R5", "0.1;13.5", "0"})}
            Dim ime = "Ogranak " & Chr(64 + CInt(k(0)))
            Krug(db, {"ElneVo_KANAL", k(0)}, {"ElneVo_KANAL_POSTAVKE_" & k(0), ime, "Oborinski", "0"}, {"ElneVo_KANAL" & k(0), k(1) & ";C" & k(0) + 3 & ";R" & k(0) + 4})
            Okno(db, "R" & k(0) + 4, k(0), "RO-" & k(0) + 4)
            CrtezTestHelpers.Dodaj(db, New Line(New Point3d(40, 0, 0), New Point3d(40, -20, 0)), "ESS_KANAL_" & k(0),
                                   Cijev("C" & k(0) + 3, "PVC", "250", "0;0;0;Asfalt;0.90;" & k(2) & ";Trava;0.4;0;0;Krov;1;0;0;0;0;" & k(3), "7.3", "ID"), {"C" & k(0) + 3, "C" & k(0) + 3})
        Next
        Dim r = Redovi(80, 0)
        Dim zadnji = Function(kanal As String) r.Last(Function(red) red(0) = kanal)
        Dim spoj = r.Single(Function(red) red(0) = "Kolektor A" And red(2) = "RO-2")
        Assert.Equal({"Ogranak B", "Ogranak C"}, spoj(6).Split(";"c).OrderBy(Function(s) s))
        ' Upstream area: both channels' cumulative areas (0.9 + 0.2 + 0.2 of D and E through B); total with its own 0.6.
        Assert.Equal(Val(zadnji("Ogranak B")(9)) + Val(zadnji("Ogranak C")(9)), Val(spoj(7)), 6)
        Assert.Equal(0.6 + 1.3, Val(spoj(8)), 6)
        ' tip 0: eta = phi = 1 and the flow is every upstream surface flow plus every concentrated inflow:
        ' A 52.5 + 57.75 + 67.5, B 54 + 47.25, C 27, D and E 13.5 each; concentrated C3 5 and C6 3.
        Assert.Equal({"1", "1"}, {spoj(11), spoj(12)})
        Assert.Equal(52.5 + 57.75 + 67.5 + 54 + 47.25 + 27 + 27 + 5 + 3, Val(spoj(14)), 6)
    End Sub

    <Fact>
    Public Sub Kanal_u_uzvodni_kraj_drugoga_ulazi_u_njegov_prvi_red_i_dalje()
        Dim db = CrtezTestHelpers.Otvori()
        ' Ogranak C (pipe C6: 27 l/s from 0.2 ha, 3 l/s concentrated) flows into RO-6, the upstream end of Ogranak B.
        Krug(db, {"ElneVo_KANAL", "3"}, {"ElneVo_KANAL_POSTAVKE_3", "Ogranak C", "Oborinski", "0"}, {"ElneVo_KANAL3", "R6;C6;R7"})
        Okno(db, "R7", "3", "RO-7")
        CrtezTestHelpers.Dodaj(db, New Line(New Point3d(40, 0, 0), New Point3d(40, -20, 0)), "ESS_KANAL_3",
                               Cijev("C6", "PVC", "250", "0;0;0;Asfalt;0.90;0.2;27;Trava;0.4;0;0;Krov;1;0;0;0;0;3", "7.3", "ID"), {"C6", "C6"})
        Dim r = Redovi(80, 1)
        ' Ogranak B's first row (C5: 54 l/s, 0.45 ha) and the row of Kolektor A it flows into at RO-2
        ' (A 52.5 + 57.75 + 67.5 and 5 l/s concentrated, B 54 + 47.25, C 27 and 3 l/s; 2.75 ha).
        Dim prvi = r.First(Function(red) red(0) = "Ogranak B")
        Dim spoj = r.Single(Function(red) red(0) = "Kolektor A" And red(2) = "RO-2")
        For Each slucaj In {({prvi, 54 + 27, 0.65, 3}), ({spoj, 306, 2.75, 8})}
            Dim red = DirectCast(slucaj(0), String())
            Dim povrsina = CDbl(slucaj(2))
            Assert.Equal(Math.Round(CDbl(slucaj(1)) / (150 * povrsina), 4), Val(red(10)), 4)
            Dim q = povrsina * Val(red(10)) * Val(red(11)) * Val(red(12)) * 150 + CDbl(slucaj(3))
            Assert.InRange(Val(red(14)), q - 0.05, q + 0.05)
        Next
    End Sub

    <Fact>
    Public Sub Uzduzni_presjek_prati_promjer_i_stjenku()
        Dim db = CrtezTestHelpers.Novi()
        Dim crta = Function(oib As String, vrsta As String, dn As String, id_od As String, stijenka As String)
                       Return CrtezTestHelpers.Dodaj(db, New Line(New Point3d(0, 10, 0), New Point3d(40, 11, 0)), "ESS_KANAL_1", {"ESS_KANAL_1_P", oib, vrsta, dn, id_od, stijenka, "0"})
                   End Function
        Dim glc = crta("C1", "GLC", "300", "ID", "10")
        Dim dlc = crta("C1", "DLC", "300", "ID", "10")
        Dim dlc1 = crta("C1", "DLC1", "300", "ID", "10")
        Dim debs = crta("C1", "DEBS", "300", "ID", "10")
        Dim glc_od = crta("C2", "GLC", "250", "OD", "9.5")
        Dim tdn = CrtezTestHelpers.Dodaj(db, New DBText With {.TextString = "DN300"}, "ESS_KANAL_1", {"ESS_KANAL_1_P", "C1", "TDN", "300", "ID", "10", "0"})
        ' ID 300 to OD 315 with a 12 mm wall: inner 291, the crown line drops 9 mm; wall 10 to 12 lowers DLC1 and DEBS by 2 mm.
        Module1_h.PROMJENA_DIMENZIJE_CIJEVI_U_UZDUZNOM_PRESJEKU("C1", "ESS_KANAL_1", "315", "OD", "12")
        Assert.Equal({9.991, 10.0, 9.998, 9.998}, {glc, dlc, dlc1, debs}.Select(Function(l) Math.Round(l.StartPoint.Y, 6)))
        Assert.Equal(10.998, debs.EndPoint.Y, 6)
        Assert.Equal({"315", "OD", "12"}, {3, 4, 5}.Select(Function(i) CrtezTestHelpers.Xpodatak(dlc, "ESS_KANAL_1_P", i)))
        Assert.Equal("DN315", tdn.TextString)
        ' OD 250 (wall 9.5, inner 231) to OD 315 (wall 12, inner 291): up 60 mm.
        Module1_h.PROMJENA_DIMENZIJE_CIJEVI_U_UZDUZNOM_PRESJEKU("C2", "ESS_KANAL_1", "315", "OD", "12")
        Assert.Equal(10.06, glc_od.StartPoint.Y, 6)
    End Sub

    <Fact>
    Public Sub Spremanje_ne_dira_liniju_koja_nije_cijev_a_kracoj_cijevi_dopunjuje_nule()
        Dim db = CrtezTestHelpers.Novi()
        Dim x = Cijev("K1", "PVC", "250", "0", "7.3", "ID")
        x(2) = "KANAL"
        Dim linija = CrtezTestHelpers.Dodaj(db, New Line(Point3d.Origin, New Point3d(10, 0, 0)), "ESS_KANAL_1", x, {"K1", "K1"})
        ' A pipe with the same application after it stores nothing past field 25.
        Dim kraca = CrtezTestHelpers.Dodaj(db, New Line(Point3d.Origin, New Point3d(0, 10, 0)), "ESS_KANAL_1", Cijev("K1", "PVC", "250", "0", "7.3", "ID").Take(26).ToArray(), {"K1", "K1"})
        Module1_h.SET_ESSxHIDRO("K1", "1;2;3")
        Assert.Equal(x, linija.GetXDataForApplication("ElneVo").AsArray().Select(Function(t) CStr(t.Value)))
        Assert.Equal({"1;2;3", "0", "0", "0", "0", "0"}, kraca.GetXDataForApplication("ElneVo").AsArray().Skip(25).Select(Function(t) CStr(t.Value)))
    End Sub

    <Fact>
    Public Sub Odustajanje_od_tocke_ne_crta_nista_i_zatvara_formu()
        Dim db = CrtezTestHelpers.Otvori()
        Module1_h.HIDRAULIKA()
        Module1_h.frm_H.Button2.PerformClick()
        Application.DoEvents()
        Dim f2 = Application.OpenForms.OfType(Of Form2)().Single()
        Dim prije = db.Entiteti.Count()
        Editor.Ulaz = New IO.StringReader(vbLf)
        f2.Button2.PerformClick()
        Application.DoEvents()
        Assert.True(f2.IsDisposed)
        Assert.Equal(prije, db.Entiteti.Count())
    End Sub

End Class
