' Part of the ZwCAD stand-in (not ZwCAD itself): reads and writes the drawing as a plain text DXF
' subset, the ENTITIES section alone with LINE, CIRCLE, TEXT and INSERT, their layer, colour,
' invisibility, points, radius, height, text, block name and xdata (1001 application, 1000 strings).
Imports System.Globalization
Imports System.IO
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Namespace ZwZamjena

    Public Module Dxf

        Private ReadOnly Kultura As CultureInfo = CultureInfo.InvariantCulture

        Public Function Ucitaj(put As String) As Database
            Dim db As New Database
            Dim redovi = File.ReadAllLines(put)
            Dim parovi As New List(Of KeyValuePair(Of Integer, String))
            For i = 0 To redovi.Length - 2 Step 2
                parovi.Add(New KeyValuePair(Of Integer, String)(CInt(redovi(i).Trim()), redovi(i + 1).Trim()))
            Next
            Dim uEntitetima As Boolean = False
            Dim ent As Entity = Nothing
            Dim tocke As New Dictionary(Of Integer, Double)
            Dim xpodaci As New List(Of TypedValue)
            For Each par In parovi.Concat({New KeyValuePair(Of Integer, String)(0, "EOF")})
                If par.Key = 0 Then
                    If ent IsNot Nothing Then
                        Zavrsi(ent, tocke, xpodaci)
                        db.DodajEntitet(ent)
                    End If
                    ent = Nothing
                    tocke.Clear()
                    xpodaci.Clear()
                    ' Only pairs inside ENTITIES are read, and HEADER, TABLES and BLOCKS are
                    ' skipped, so layers and block definitions in a full DXF are not loaded,
                    ' unlike ZwCAD opening the same file.
                    If uEntitetima Then
                        Select Case par.Value.ToUpperInvariant()
                            Case "LINE" : ent = New Line()
                            Case "CIRCLE" : ent = New Circle()
                            Case "TEXT" : ent = New DBText()
                            Case "INSERT" : ent = New BlockReference()
                            Case "ENDSEC" : uEntitetima = False
                        End Select
                    End If
                ElseIf par.Key = 2 AndAlso par.Value = "ENTITIES" AndAlso ent Is Nothing Then
                    uEntitetima = True
                ElseIf ent IsNot Nothing Then
                    Select Case par.Key
                        Case 8 : ent.Layer = par.Value
                        Case 60 : ent.Visible = par.Value <> "1"
                        Case 62 : ent.ColorIndex = CInt(par.Value)
                        Case 1 : If TypeOf ent Is DBText Then CType(ent, DBText).TextString = par.Value
                        Case 2 : If TypeOf ent Is BlockReference Then CType(ent, BlockReference).Name = par.Value
                        Case 10, 20, 30, 11, 21, 31, 40, 41, 50, 72, 73
                            tocke(par.Key) = Double.Parse(par.Value, Kultura)
                        ' Every group code from 1000 up is kept as a string, so real, integer or
                        ' point xdata (1040, 1070, 1010) comes back as text, whereas ZwCAD types
                        ' each value by its code.
                        Case Is >= 1000
                            xpodaci.Add(New TypedValue(par.Key, par.Value))
                    End Select
                End If
            Next
            Return db
        End Function

        Private Sub Zavrsi(ent As Entity, b As Dictionary(Of Integer, Double), xpodaci As List(Of TypedValue))
            Dim broj = Function(kod As Integer, inace As Double) If(b.ContainsKey(kod), b(kod), inace)
            Dim prva As New Point3d(broj(10, 0), broj(20, 0), broj(30, 0))
            Dim druga As New Point3d(broj(11, 0), broj(21, 0), broj(31, 0))
            If TypeOf ent Is Line Then
                CType(ent, Line).StartPoint = prva
                CType(ent, Line).EndPoint = druga
            ElseIf TypeOf ent Is Circle Then
                CType(ent, Circle).Center = prva
                CType(ent, Circle).Radius = broj(40, 0)
            ElseIf TypeOf ent Is DBText Then
                Dim tekst = CType(ent, DBText)
                tekst.Position = prva
                tekst.AlignmentPoint = If(b.ContainsKey(11), druga, prva)
                tekst.Height = broj(40, 0.2)
                tekst.WidthFactor = broj(41, 1)
                tekst.Rotation = broj(50, 0) * Math.PI / 180
                tekst.HorizontalMode = CType(CInt(broj(72, 0)), TextHorizontalMode)
                tekst.VerticalMode = CType(CInt(broj(73, 0)), TextVerticalMode)
            ElseIf TypeOf ent Is BlockReference Then
                ' An INSERT keeps only its insertion point: scale (41) and rotation (50) are
                ' parsed into the dictionary but never applied, and 42 and 43 are not read at all.
                CType(ent, BlockReference).Position = prva
            End If
            If xpodaci.Count > 0 Then ent.XData = New ResultBuffer(xpodaci.ToArray())
        End Sub

        Public Sub Spremi(db As Database, put As String)
            Dim izlaz As New List(Of String)
            Dim pisi = Sub(kod As Integer, vrijednost As Object)
                           izlaz.Add(kod.ToString().PadLeft(3))
                           izlaz.Add(If(TypeOf vrijednost Is Double, CDbl(vrijednost).ToString("R", Kultura), CStr(vrijednost)))
                       End Sub
            Dim tocka = Sub(kod As Integer, t As Point3d)
                            pisi(kod, t.X)
                            pisi(kod + 10, t.Y)
                            pisi(kod + 20, t.Z)
                        End Sub
            pisi(0, "SECTION")
            pisi(2, "ENTITIES")
            For Each ent In db.Entiteti
                pisi(0, ent.DxfIme)
                pisi(8, ent.Layer)
                If Not ent.Visible Then pisi(60, "1")
                If ent.ColorIndex <> 256 Then pisi(62, ent.ColorIndex.ToString())
                If TypeOf ent Is Line Then
                    tocka(10, CType(ent, Line).StartPoint)
                    tocka(11, CType(ent, Line).EndPoint)
                ElseIf TypeOf ent Is Circle Then
                    tocka(10, CType(ent, Circle).Center)
                    pisi(40, CType(ent, Circle).Radius)
                ElseIf TypeOf ent Is DBText Then
                    Dim tekst = CType(ent, DBText)
                    tocka(10, tekst.Position)
                    pisi(40, tekst.Height)
                    pisi(1, tekst.TextString)
                    If tekst.Rotation <> 0 Then pisi(50, tekst.Rotation * 180 / Math.PI)
                    If tekst.WidthFactor <> 1 Then pisi(41, tekst.WidthFactor)
                    If tekst.HorizontalMode <> 0 Then pisi(72, CInt(tekst.HorizontalMode).ToString())
                    tocka(11, tekst.AlignmentPoint)
                    If tekst.VerticalMode <> 0 Then pisi(73, CInt(tekst.VerticalMode).ToString())
                ElseIf TypeOf ent Is BlockReference Then
                    pisi(2, CType(ent, BlockReference).Name)
                    tocka(10, CType(ent, BlockReference).Position)
                End If
                If ent.XData IsNot Nothing Then
                    For Each tv As TypedValue In ent.XData.AsArray()
                        pisi(tv.TypeCode, If(tv.Value Is Nothing, "", tv.Value.ToString()))
                    Next
                End If
            Next
            pisi(0, "ENDSEC")
            pisi(0, "EOF")
            File.WriteAllLines(put, izlaz)
        End Sub

    End Module

End Namespace
