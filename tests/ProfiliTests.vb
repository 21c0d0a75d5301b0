<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The profile tables the automatic sizing rests on (Module1_h.ProfiliCijevi.vb).</summary>
Public Class ProfiliTests

    <Fact>
    Public Sub Najmanji_profil_ID_i_OD_s_debljinom_stjenke()
        ' ID: PVC, the smallest size not below 180 is 200; OD: PP at exactly 315 stays 315.
        Assert.Equal("200", Module1_h.odaberi_profil_prvi_put(180, "PVC", "ID"))
        Assert.Equal("315", Module1_h.odaberi_profil_prvi_put(315, "PP", "OD"))
        Assert.Equal(5.9, CDbl(Module1_h.vrati_debljinu_stjenke_cijevi(200, "PVC", "ID")))
        Assert.Equal(12.0, CDbl(Module1_h.vrati_debljinu_stjenke_cijevi(315, "PP", "OD")))
        ' A size that is not in the table has no wall.
        Assert.Equal(0.0, CDbl(Module1_h.vrati_debljinu_stjenke_cijevi(201, "PVC", "ID")))
    End Sub

    <Fact>
    Public Sub Materijal_kojeg_tablica_nema_daje_nulu()
        ' "PP KOR" has only an ID table; under OD it is unknown.
        Assert.Equal("0", Module1_h.odaberi_profil_prvi_put(300, "PP KOR", "OD"))
        Assert.Equal("0", Module1_h.odaberi_profil_prvi_put(300, "BETON", "ID"))
        ' The wall table falls back to its own list for such a material.
        Assert.Equal(22.0, CDbl(Module1_h.vrati_debljinu_stjenke_cijevi(300, "BETON", "ID")))
        ' Above the largest size of the table.
        Assert.Equal("0", Module1_h.odaberi_profil_prvi_put(401, "PE-HD KOR", "ID"))
    End Sub

End Class
