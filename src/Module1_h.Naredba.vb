Imports System.IO
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime

Partial Module Module1_h

    ''' <summary>
    ''' The plug-in's command: loads the texts, the relation table and the calculation settings from
    ''' the folder Podaci beside the plug-in, then fills and shows the hydraulics form.
    ''' </summary>
    <CommandMethod("HIDRAULIKA")>
    Public Sub HIDRAULIKA()

        Dim mapa_podataka As String = Path.Combine(Path.GetDirectoryName(GetType(Module1_h).Assembly.Location), "Podaci")

        lokacija_prijevoda = Path.Combine(mapa_podataka, "Prijevod_Hidraulika.txt")
        Lista_Prijevod_Hidraulika.Clear()
        Lista_Prijevod_Hidraulika.AddRange(File.ReadAllLines(lokacija_prijevoda))

        ' H/D;Q/Qp;V/Vp a line, "." as the decimal mark, so Val reads it in any culture.
        ODNOS_H.Clear()
        ODNOS_Q.Clear()
        ODNOS_V.Clear()
        For Each red As String In File.ReadAllLines(Path.Combine(mapa_podataka, "Odnosi_punjenja.txt"))
            If red.Trim = "" Or red.StartsWith("#") Then Continue For
            Dim stupci() As String = red.Split(";")
            ODNOS_H.Add(Val(stupci(0)))
            ODNOS_Q.Add(Val(stupci(1)))
            ODNOS_V.Add(Val(stupci(2)))
        Next

        For Each red As String In File.ReadAllLines(Path.Combine(mapa_podataka, "Postavke_Hidraulika.txt"))
            If InStr(1, red, "=") = 0 Or red.StartsWith("#") Then Continue For
            Dim vrijednost As Double = Val(Mid(red, InStr(1, red, "=") + 1))
            Select Case Left(red, InStr(1, red, "=") - 1).Trim
                Case "H_INTENZITET_OB" : H_INTENZITET_OB = vrijednost
                Case "H_HRAPAVOST" : H_HRAPAVOST = vrijednost
                Case "H_N" : H_N = vrijednost
                Case "H_min_brzina" : H_min_brzina = vrijednost
                Case "H_max_brzina" : H_max_brzina = vrijednost
                Case "KORISITI_AUTOMATSKO_DIMENZIONIRANJE" : KORISITI_AUTOMATSKO_DIMENZIONIRANJE = vrijednost
                Case "MINIMALNI_PROFIL_CIJEVI_POCETNI" : MINIMALNI_PROFIL_CIJEVI_POCETNI = vrijednost
                Case "ISPUNJENOST_PROFILA" : ISPUNJENOST_PROFILA = vrijednost
                Case "tip_proracuna" : tip_proracuna = vrijednost
            End Select
        Next

        If frm_H.IsDisposed Then
            frm_H = New Form_h1
        End If
        puni_formu1()
        frm_H.Show()
        screen_device = Screen.FromControl(frm_H).DeviceName

    End Sub

    ''' <summary>
    ''' The point at the given distance from pt in the direction of angle (radians, 0 = +X).
    ''' </summary>
    Public Function PolarPoint(ByVal pt As Point3d, ByVal angle As Double, ByVal distance As Double) As Point3d
        Return New Point3d(pt.X + distance * Math.Cos(angle), pt.Y + distance * Math.Sin(angle), pt.Z)
    End Function

    ''' <summary>
    ''' The pipe id of section broj_dionice (1..) of channel broj_kanala: the pipe between the
    ''' section's two manholes in the chain as oibovi_postojeceg_kanala gives it. "0" when there is none.
    ''' </summary>
    Public Function oib_selektirane_cijevi(ByVal broj_kanala As String, ByVal broj_dionice As String) As String
        Dim oibovi() As String = oibovi_postojeceg_kanala(broj_kanala).Split(";")
        Dim mjesto As Integer = 2 * CInt(Val(broj_dionice)) - 1
        If mjesto < 1 Or mjesto > UBound(oibovi) Then
            Return "0"
        End If
        Return oibovi(mjesto)
    End Function

    ''' <summary>
    ''' Field 25 of the ElneVo xdata of pipe OIB, the counterpart of SET_ESSxHIDRO. "0" when the
    ''' pipe or the field is missing.
    ''' </summary>
    Public Function GET_ESSxHIDRO(ByVal OIB As String) As String

        Dim acDoc As Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ESSX_PODATAK25 As String = "0"

        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

            Dim sfEnts(2) As TypedValue
            sfEnts.SetValue(New TypedValue(DxfCode.Start, "LINE"), 0)
            sfEnts.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo"), 1)
            sfEnts.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, OIB), 2)

            Dim selectionRes As PromptSelectionResult = acDoc.Editor.SelectAll(New SelectionFilter(sfEnts))
            If selectionRes.Status = PromptStatus.OK Then
                For Each oid_CIJEV As ObjectId In selectionRes.Value.GetObjectIds()
                    Dim ent_val_podatak As Entity = acTrans.GetObject(oid_CIJEV, OpenMode.ForRead)
                    Dim brojac_podatak As Integer = 0
                    For Each tv As TypedValue In ent_val_podatak.GetXDataForApplication("ElneVo")
                        If brojac_podatak = 2 And tv.Value.ToString <> "CIJEV" Then
                            Exit For
                        End If
                        If brojac_podatak = 25 Then
                            ESSX_PODATAK25 = tv.Value.ToString
                        End If
                        brojac_podatak = brojac_podatak + 1
                    Next
                Next
            End If
            acTrans.Commit()

        End Using

        Return ESSX_PODATAK25

    End Function

End Module
