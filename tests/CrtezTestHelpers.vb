Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

''' <summary>Drawings for the tests, opened as the host opens them.</summary>
Friend Module CrtezTestHelpers

    Function Otvori(Optional ime As String = "primjer.dxf") As Database
        Dim db = ZwZamjena.Dxf.Ucitaj(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ime))
        Core.Application.DocumentManager.MdiActiveDocument = New Document(db)
        Return db
    End Function

    Function Novi() As Database
        Dim db As New Database
        Core.Application.DocumentManager.MdiActiveDocument = New Document(db)
        Return db
    End Function

    ''' <summary>Adds an entity carrying xdata: each group is an application name followed by its strings.</summary>
    Function Dodaj(Of T As Entity)(db As Database, ent As T, sloj As String, ParamArray skupine As String()()) As T
        ent.Layer = sloj
        For Each skupina In skupine
            ent.XData = New ResultBuffer(skupina.Select(Function(s, i) New TypedValue(If(i = 0, 1001, 1000), s)).ToArray())
        Next
        db.DodajEntitet(ent)
        Return ent
    End Function

    Function Xpodatak(ent As Entity, aplikacija As String, mjesto As Integer) As String
        Return CStr(ent.GetXDataForApplication(aplikacija).AsArray()(mjesto).Value)
    End Function

    Function Pronadji(Of T As Entity)(db As Database, aplikacija As String, Optional uvjet As Func(Of T, Boolean) = Nothing) As T
        Return db.Entiteti.OfType(Of T)().First(Function(e) e.GetXDataForApplication(aplikacija) IsNot Nothing AndAlso (uvjet Is Nothing OrElse uvjet(e)))
    End Function

    ''' <summary>Closes every form the plug-in left open.</summary>
    Sub ZatvoriForme()
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Runs akcija while a timer closes the first message box; returns its caption and message
    ''' (Mono draws the message itself and keeps it in the box's private field msgbox_text).</summary>
    Function UzPoruku(akcija As Action) As String
        Dim tekst As String = Nothing
        Dim prije = Application.OpenForms.Cast(Of Form)().ToList()
        Using sat As New Timer With {.Interval = 100}
            AddHandler sat.Tick, Sub()
                                     For Each f In Application.OpenForms.Cast(Of Form)().Except(prije).ToList()
                                         Dim poruka = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                         tekst = f.Text & vbLf & CStr(poruka?.GetValue(f))
                                         f.Close()
                                     Next
                                 End Sub
            sat.Start()
            akcija()
        End Using
        Return tekst
    End Function

End Module
