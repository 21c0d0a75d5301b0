Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput

''' <summary>One test a job, on the README's example drawing, through the plug-in's command as the host runs it.</summary>
Public Class PosloviTests
    Implements IDisposable

    Private ReadOnly db As Database = CrtezTestHelpers.Otvori()

    Public Sub Dispose() Implements IDisposable.Dispose
        CrtezTestHelpers.ZatvoriForme()
    End Sub

    Private Function Pokreni() As Form_h1
        Module1_h.HIDRAULIKA()
        Application.DoEvents()
        Return Module1_h.frm_H
    End Function

    Private Function Proracun() As Form2
        Pokreni().Button2.PerformClick()
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of Form2)().Single()
    End Function

    Private Function Cijev(oib As String) As Line
        Return CrtezTestHelpers.Pronadji(Of Line)(db, oib, Function(l) l.GetXDataForApplication("ElneVo") IsNot Nothing)
    End Function

    <Fact>
    Public Sub J1_forma_prikazuje_kanale_dionice_i_parametre_cijevi()
        Dim f = Pokreni()
        Assert.True(f.Visible)
        For Each stablo In {f.TreeView1, f.TreeView2}
            Assert.Equal("Kolektor A", stablo.Nodes.Cast(Of TreeNode)().Single().Text)
            Assert.Equal("Ogranak B", stablo.Nodes(0).Nodes.Cast(Of TreeNode)().Single().Text)
        Next
        Assert.Equal({"1", "Kolektor A", "Oborinski"}, {f.TextBox1.Text, f.TextBox2.Text, f.TextBox3.Text})
        Assert.Equal(3, f.ListView1.Items.Count)
        Assert.Equal({"1", "RO-1", "RO-2"}, f.ListView1.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray())
        Assert.Equal("C1", f.Label31.Text)
        ' C1: Asfalt c 0.90 on 0.30 ha giving 40.5 l/s, Krov on 0.10 ha.
        Assert.Equal("Asfalt", f.ComboBox1.Text)
        Assert.Equal(0.9D, f.NumericUpDown6.Value)
        Assert.Equal(0.3D, f.NumericUpDown12.Value)
        Assert.Equal(40.5D, f.NumericUpDown7.Value)
        Assert.Equal("Krov", f.ComboBox3.Text)
        Assert.Equal(0.1D, f.NumericUpDown14.Value)
    End Sub

    <Fact>
    Public Sub J2_spremanje_pise_polje_25_cijevi()
        Dim f = Pokreni()
        f.NumericUpDown12.Value = 0.45D
        f.Button1.PerformClick()
        Dim polja = CrtezTestHelpers.Xpodatak(Cijev("C1"), "ElneVo", 25).Split(";"c)
        Assert.Equal(18, polja.Length)
        Assert.Equal(0.45, Val(polja(5)))
        Assert.Equal({"Asfalt", "Trava", "Krov"}, {polja(3), polja(7), polja(11)})
    End Sub

    <Fact>
    Public Sub J3_proracun_po_kanalima_s_dotokom_i_Prandtl_Colebrook()
        Dim f2 = Proracun()
        Dim redovi = f2.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray()).ToList()
        ' Ogranak B first (two pipes), its separator and a blank row, then Kolektor A (three pipes).
        Assert.Equal({"Ogranak B", "Ogranak B", "SPOJNA LINIJA", Nothing, "Kolektor A", "Kolektor A", "Kolektor A", "SPOJNA LINIJA"}, redovi.Take(8).Select(Function(r) r(0)).ToArray())
        ' Flows grow downstream along Kolektor A.
        Assert.True(Val(redovi(4)(14)) < Val(redovi(5)(14)) And Val(redovi(5)(14)) < Val(redovi(6)(14)))
        ' The row from RO-2 receives Ogranak B: its area (column 9 of its last row) and the sum.
        Assert.Equal({"RO-1", "RO-2", "Ogranak B"}, {redovi(6)(1), redovi(6)(2), redovi(6)(6)})
        Assert.Equal(redovi(1)(9), redovi(6)(7))
        Assert.Equal(0.6 + 0.9, Val(redovi(6)(8)), 6)
        Assert.Equal(0.55 + 0.5 + 0.6 + 0.9, Val(redovi(6)(9)), 6)
        ' C5, DN 250 at 1.5 %, k = 0.4 mm, nu = 1.31e-6 m2/s:
        ' v = -2 sqrt(2gDI) log10(2.51 nu / (D sqrt(2gDI)) + k / (3.71 D)), sqrt(2*9.81*0.25*0.015) = 0.27125,
        ' 2.51*1.31e-6/(0.25*0.27125) = 4.849e-5, 0.0004/(3.71*0.25) = 4.313e-4, log10(4.798e-4) = -3.3189,
        ' v = 1.8005 m/s; Qmax = v * pi * 0.25^2 / 4 = 0.08838 m3/s = 88.4 l/s.
        Assert.Equal("250", redovi(0)(16))
        Assert.Equal(1.8, Val(redovi(0)(18)), 1)
        Assert.InRange(Val(redovi(0)(17)), 87.5, 89.0)
        f2.Button1.PerformClick()
        Assert.True(f2.IsDisposed)
    End Sub

    <Fact>
    Public Sub J4_tablica_se_ispisuje_na_odabranu_tocku()
        Dim f2 = Proracun()
        Dim prije = db.Entiteti.Count()
        Editor.Ulaz = New IO.StringReader("100,50" & vbLf)
        f2.Button2.PerformClick()
        Application.DoEvents()
        Assert.True(f2.IsDisposed)
        Dim tekstovi = db.Entiteti.Skip(prije).OfType(Of DBText)().ToList()
        Dim na = Function(x As Double, y As Double) tekstovi.Single(Function(t) Math.Abs(t.AlignmentPoint.X - x) < 0.001 And Math.Abs(t.AlignmentPoint.Y - y) < 0.001).TextString
        ' The table starts 2.5 right of and 0.5 below the point; columns 1.56 wide, header lines 0.35 apart.
        Assert.Equal("Naziv HI", na(103.28, 49.15))
        Assert.Equal("Naziv ST", na(103.28, 48.1))
        Assert.Equal("Qmax", na(104.84, 49.15))
        ' The first row's cells sit 0.7 below the header: channel name, then its length in column 3.
        Assert.Equal("Ogranak B", na(103.28, 47.5))
        Assert.Equal("35", na(107.96, 47.5))
        Assert.Contains(tekstovi, Function(t) t.TextString = Module1_h.Lista_Prijevod_Hidraulika(232) & "1 / 1")
        Assert.Contains(tekstovi, Function(t) t.TextString = Module1_h.Lista_Prijevod_Hidraulika(231))
    End Sub

    <Fact>
    Public Sub J5_predlozeni_profili_se_upisuju_u_crtez()
        Dim f2 = Proracun()
        Dim glc = CrtezTestHelpers.Pronadji(Of Line)(db, "ESS_KANAL_1_P", Function(l) CrtezTestHelpers.Xpodatak(l, "ESS_KANAL_1_P", 2) = "GLC")
        Dim glc_y = glc.StartPoint.Y
        f2.Button3.PerformClick()
        Application.DoEvents()
        Assert.True(f2.Visible)
        ' C1 (BC, ID) goes from DN 300 to 400 with its 75 mm wall; C4 (PP, OD) keeps inner 291 as OD 315.
        Dim c1 = Cijev("C1")
        Assert.Equal({"400", "75", "ID"}, {CrtezTestHelpers.Xpodatak(c1, "ElneVo", 5), CrtezTestHelpers.Xpodatak(c1, "ElneVo", 29), CrtezTestHelpers.Xpodatak(c1, "ElneVo", 30)})
        Assert.Equal({"315", "OD"}, {CrtezTestHelpers.Xpodatak(Cijev("C4"), "ElneVo", 5), CrtezTestHelpers.Xpodatak(Cijev("C4"), "ElneVo", 30)})
        Dim natpis = CrtezTestHelpers.Pronadji(Of DBText)(db, "ElneVo", Function(t) CrtezTestHelpers.Xpodatak(t, "ElneVo", 1) = "C1")
        Assert.Equal("DN400", natpis.TextString)
        ' The crown rises by the inner diameter's change, 100 mm = 0.1 drawing units.
        Assert.Equal(glc_y + 0.1, glc.StartPoint.Y, 6)
        ' The bedding sinks by the wall's change (10 mm), so R2's depth grows from 2.08 to 2.09.
        Dim dubina = CrtezTestHelpers.Pronadji(Of DBText)(db, "R2", Function(t) CrtezTestHelpers.Xpodatak(t, "ESS_KANAL_1_P", 2) = "TDIL")
        Assert.Equal("2.09", dubina.TextString)
    End Sub

End Class
