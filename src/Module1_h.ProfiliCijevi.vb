' Picks a standard profile size for a pipe and looks up a per-size number for that profile, both
' from hard-coded tables chosen by a material string and by a mode string that is either "OD" or
' "ID". odaberi_profil_prvi_put rounds a required minimum up to the smallest listed profile of
' that material and returns it as text, or "0" when nothing fits. vrati_debljinu_stjenke_cijevi
' takes a profile as a Double and returns the value stored against that exact size, also as text,
' or 0 when there is no match. For every material and mode the first function accepts, each
' profile it can return has an entry in the second function's table for the same material and
' mode, so its result converted to Double can be passed straight on.
Partial Module Module1_h

    ''' <summary>
    ''' Each material block is a ladder of ascending thresholds tested with &lt;=, so the first test
    ''' that passes gives the smallest listed profile not below the minimum. For example, PE with
    ''' 170.0 fails 40 through 160, passes 180 and returns "180", while an exact 160.0 returns
    ''' "160". Zero or negative minimums return the smallest size of the material. A minimum above
    ''' the largest size drops out of every block and reaches the final Return "0".
    ''' </summary>
    Function odaberi_profil_prvi_put(ByVal minimalni_profil As Double, ByVal materijal_cijevi As String, ByVal dn_id As String) As String




        ' Mode and material are compared with exact string literals, so a mode value other than
        ' "OD" or "ID" skips both branches and ends at the final Return "0".
        If dn_id = "OD" Then
            ' The outer test lists the materials this mode supports. Any other material returns
            ' "0" at the Else, including "PP KOR" and "PE KOR", which have ladders only under
            ' "ID".
            If materijal_cijevi = "PE-HD KOR" Or materijal_cijevi = "PP" Or materijal_cijevi = "PE" Or materijal_cijevi = "PEHD" Then

                ' A PE-HD KOR minimum of 1300.0 passes none of these tests, leaves every block
                ' without returning and ends at the final Return "0".
                If materijal_cijevi = "PE-HD KOR" Then
                    If minimalni_profil <= 160.0 Then Return "160"
                    If minimalni_profil <= 200.0 Then Return "200"
                    If minimalni_profil <= 250.0 Then Return "250"
                    If minimalni_profil <= 315.0 Then Return "315"
                    If minimalni_profil <= 400.0 Then Return "400"
                    If minimalni_profil <= 500.0 Then Return "500"
                    If minimalni_profil <= 630.0 Then Return "630"
                    If minimalni_profil <= 800.0 Then Return "800"
                    If minimalni_profil <= 1000.0 Then Return "1000"
                    If minimalni_profil <= 1200.0 Then Return "1200"
                End If


                ' PP stops at 500, so a minimum of 520.0 falls through to "0", while 480.0 returns
                ' "500".
                If materijal_cijevi = "PP" Then
                    If minimalni_profil <= 160.0 Then Return "160"
                    If minimalni_profil <= 200.0 Then Return "200"
                    If minimalni_profil <= 250.0 Then Return "250"
                    If minimalni_profil <= 315.0 Then Return "315"
                    If minimalni_profil <= 400.0 Then Return "400"
                    If minimalni_profil <= 500.0 Then Return "500"
                End If



                ' "PE" and "PEHD" share one ladder with close steps at the small end, so 60.0
                ' returns "63" and 100.0 returns "110".
                If materijal_cijevi = "PE" Or materijal_cijevi = "PEHD" Then
                    If minimalni_profil <= 40.0 Then Return "40"
                    If minimalni_profil <= 50.0 Then Return "50"
                    If minimalni_profil <= 63.0 Then Return "63"
                    If minimalni_profil <= 75.0 Then Return "75"
                    If minimalni_profil <= 90.0 Then Return "90"
                    If minimalni_profil <= 110.0 Then Return "110"
                    If minimalni_profil <= 125.0 Then Return "125"
                    If minimalni_profil <= 140.0 Then Return "140"
                    If minimalni_profil <= 160.0 Then Return "160"
                    If minimalni_profil <= 180.0 Then Return "180"
                    If minimalni_profil <= 225.0 Then Return "225"
                    If minimalni_profil <= 250.0 Then Return "250"
                    If minimalni_profil <= 280.0 Then Return "280"
                    If minimalni_profil <= 315.0 Then Return "315"
                    If minimalni_profil <= 355.0 Then Return "355"
                    If minimalni_profil <= 400.0 Then Return "400"
                    If minimalni_profil <= 500.0 Then Return "500"
                    If minimalni_profil <= 560.0 Then Return "560"
                    If minimalni_profil <= 630.0 Then Return "630"
                End If
            Else
                ' Here unknown materials get "0" straight away, whereas
                ' vrati_debljinu_stjenke_cijevi gives them a fallback table.
                Return "0"
            End If
        End If

        'ID
        If dn_id = "ID" Then
            ' ID mode has its own list of six materials. "PE-HD KOR" is the only material listed
            ' in both modes, and its sizes differ between them.
            If materijal_cijevi = "PE-HD KOR" Or materijal_cijevi = "PP KOR" Or materijal_cijevi = "PE KOR" Or materijal_cijevi = "PVC" _
                Or materijal_cijevi = "BC" Or materijal_cijevi = "GRP" Then

                ' GRP has the longest ladder, with uneven steps. A minimum of 1510.0 fails 1500,
                ' passes 1535 and returns "1535", and anything above 3600.0 ends in "0".
                If materijal_cijevi = "GRP" Then

                    If minimalni_profil <= 150.0 Then Return "150"
                    If minimalni_profil <= 200.0 Then Return "200"
                    If minimalni_profil <= 250.0 Then Return "250"
                    If minimalni_profil <= 300.0 Then Return "300"
                    If minimalni_profil <= 350.0 Then Return "350"

                    If minimalni_profil <= 400.0 Then Return "400"
                    If minimalni_profil <= 450.0 Then Return "450"
                    If minimalni_profil <= 500.0 Then Return "500"
                    If minimalni_profil <= 550.0 Then Return "550"
                    If minimalni_profil <= 600.0 Then Return "600"

                    If minimalni_profil <= 650.0 Then Return "650"
                    If minimalni_profil <= 700.0 Then Return "700"
                    If minimalni_profil <= 750.0 Then Return "750"
                    If minimalni_profil <= 800.0 Then Return "800"
                    If minimalni_profil <= 860.0 Then Return "860"
                    If minimalni_profil <= 900.0 Then Return "900"
                    If minimalni_profil <= 960.0 Then Return "960"
                    If minimalni_profil <= 1000.0 Then Return "1000"
                    If minimalni_profil <= 1100.0 Then Return "1100"
                    If minimalni_profil <= 1200.0 Then Return "1200"
                    If minimalni_profil <= 1280.0 Then Return "1280"
                    If minimalni_profil <= 1350.0 Then Return "1350"
                    If minimalni_profil <= 1400.0 Then Return "1400"
                    If minimalni_profil <= 1500.0 Then Return "1500"
                    If minimalni_profil <= 1535.0 Then Return "1535"
                    If minimalni_profil <= 1600.0 Then Return "1600"
                    If minimalni_profil <= 1720.0 Then Return "1720"
                    If minimalni_profil <= 1800.0 Then Return "1800"
                    If minimalni_profil <= 1940.0 Then Return "1940"
                    If minimalni_profil <= 2000.0 Then Return "2000"
                    If minimalni_profil <= 2160.0 Then Return "2160"
                    If minimalni_profil <= 2200.0 Then Return "2200"
                    If minimalni_profil <= 2400.0 Then Return "2400"
                    If minimalni_profil <= 2555.0 Then Return "2555"
                    If minimalni_profil <= 3000.0 Then Return "3000"
                    If minimalni_profil <= 3270.0 Then Return "3270"
                    If minimalni_profil <= 3600.0 Then Return "3600"

                End If


                ' Only three sizes exist here, so 260.0 becomes "300" and anything above 400.0
                ' gives "0".
                If materijal_cijevi = "PE-HD KOR" Then


                    If minimalni_profil <= 250.0 Then Return "250"
                    If minimalni_profil <= 300.0 Then Return "300"
                    If minimalni_profil <= 400.0 Then Return "400"

                End If


                ' "PP KOR" and "PE KOR" share one ladder from 200 to 1000, so 700.0 returns "800".
                If materijal_cijevi = "PP KOR" Or materijal_cijevi = "PE KOR" Then
                    If minimalni_profil <= 200.0 Then Return "200"
                    If minimalni_profil <= 250.0 Then Return "250"
                    If minimalni_profil <= 300.0 Then Return "300"
                    If minimalni_profil <= 400.0 Then Return "400"
                    If minimalni_profil <= 500.0 Then Return "500"

                    If minimalni_profil <= 600.0 Then Return "600"
                    If minimalni_profil <= 800.0 Then Return "800"
                    If minimalni_profil <= 1000.0 Then Return "1000"

                End If


                If materijal_cijevi = "PVC" Then


                    If minimalni_profil <= 100.0 Then Return "100"
                    If minimalni_profil <= 125.0 Then Return "125"
                    If minimalni_profil <= 150.0 Then Return "150"
                    If minimalni_profil <= 200.0 Then Return "200"
                    If minimalni_profil <= 250.0 Then Return "250"
                    If minimalni_profil <= 300.0 Then Return "300"
                    If minimalni_profil <= 400.0 Then Return "400"
                    If minimalni_profil <= 500.0 Then Return "500"

                End If


                ' BC starts at 300, so every minimum up to 300.0, including small ones such as
                ' 100.0, returns "300".
                If materijal_cijevi = "BC" Then

                    If minimalni_profil <= 300.0 Then Return "300"
                    If minimalni_profil <= 400.0 Then Return "400"
                    If minimalni_profil <= 500.0 Then Return "500"
                    If minimalni_profil <= 600.0 Then Return "600"
                    If minimalni_profil <= 800.0 Then Return "800"

                    If minimalni_profil <= 1000.0 Then Return "1000"
                    If minimalni_profil <= 1200.0 Then Return "1200"
                    If minimalni_profil <= 1400.0 Then Return "1400"

                End If

            Else
                ' Reached for materials outside the six ID materials, such as "PP" or "PE", which
                ' have ladders only under "OD".
                Return "0"
            End If

        End If

        ' Reached when the mode is neither "OD" nor "ID", or when a listed material's minimum
        ' exceeds its largest size. It is also reached when the minimum is NaN, because every <=
        ' comparison with NaN is false.
        Return "0"

    End Function

    ''' <summary>
    ''' Matches by exact equality. trenutni_profil is a Double compared with string literals, which
    ''' Visual Basic resolves by converting the literal to a number, so 160.0 matches "160" but
    ''' 170.0 or 160.5 matches nothing. The keys within each block are distinct, so at most one
    ''' assignment fires; the later Ifs are still evaluated but cannot overwrite it.
    ''' </summary>
    Function vrati_debljinu_stjenke_cijevi(ByVal trenutni_profil As Double, ByVal materijal_cijevi As String, ByVal dn_id As String) As String

        ' This value is returned whenever no key matches, so callers get "0" both for an unmatched
        ' profile and for a mode other than "OD" or "ID".
        Dim debljina As Double = 0

        'OD
        If dn_id = "OD" Then
            ' This list has the same four OD materials as odaberi_profil_prvi_put, so its results
            ' for those materials always find a key here.
            If materijal_cijevi = "PE-HD KOR" Or materijal_cijevi = "PP" Or materijal_cijevi = "PEHD" Or materijal_cijevi = "PE" Then

                If materijal_cijevi = "PE-HD KOR" Then
                    ' For example, PE-HD KOR with 400.0 sets 28.5, and the function returns that
                    ' number as text.
                    If trenutni_profil = "160" Then debljina = 11.0
                    If trenutni_profil = "200" Then debljina = 14.5
                    If trenutni_profil = "250" Then debljina = 18.0
                    If trenutni_profil = "315" Then debljina = 22.0
                    If trenutni_profil = "400" Then debljina = 28.5
                    If trenutni_profil = "500" Then debljina = 34.5
                    If trenutni_profil = "630" Then debljina = 44.0
                    If trenutni_profil = "800" Then debljina = 56.0
                    If trenutni_profil = "1000" Then debljina = 74.5
                    If trenutni_profil = "1200" Then debljina = 85.0

                End If

                ' PP keeps values separate from the PE table at the same sizes: 160.0 gives 6.3
                ' here and 6.2 under PE.
                If materijal_cijevi = "PP" Then
                    If trenutni_profil = "160" Then debljina = 6.3
                    If trenutni_profil = "200" Then debljina = 7.9
                    If trenutni_profil = "250" Then debljina = 9.5
                    If trenutni_profil = "315" Then debljina = 12.0
                    If trenutni_profil = "400" Then debljina = 15.2
                    If trenutni_profil = "500" Then debljina = 19.0
                End If


                ' This table also has a "200" key that the PE ladder in odaberi_profil_prvi_put
                ' never returns, so that entry is reached only when a caller passes 200.0
                ' directly.
                If materijal_cijevi = "PE" Or materijal_cijevi = "PEHD" Then

                    If trenutni_profil = "40" Then debljina = 1.8
                    If trenutni_profil = "50" Then debljina = 2.0
                    If trenutni_profil = "63" Then debljina = 2.5
                    If trenutni_profil = "75" Then debljina = 2.9
                    If trenutni_profil = "90" Then debljina = 3.5
                    If trenutni_profil = "110" Then debljina = 4.2
                    If trenutni_profil = "125" Then debljina = 4.8
                    If trenutni_profil = "140" Then debljina = 5.4
                    If trenutni_profil = "160" Then debljina = 6.2
                    If trenutni_profil = "180" Then debljina = 6.9

                    If trenutni_profil = "200" Then debljina = 7.7
                    If trenutni_profil = "225" Then debljina = 8.6
                    If trenutni_profil = "250" Then debljina = 9.6
                    If trenutni_profil = "280" Then debljina = 10.7

                    If trenutni_profil = "315" Then debljina = 12.1
                    If trenutni_profil = "355" Then debljina = 13.6
                    If trenutni_profil = "400" Then debljina = 15.3

                    If trenutni_profil = "500" Then debljina = 19.1
                    If trenutni_profil = "560" Then debljina = 21.4
                    If trenutni_profil = "630" Then debljina = 24.1
                End If
            Else
                ' Unlike odaberi_profil_prvi_put, a material outside the OD list does not yield 0
                ' here. It falls back to the same values as the PE-HD KOR OD table, so "PVC" with
                ' 315.0 returns "22".
                If trenutni_profil = "160" Then debljina = 11.0
                If trenutni_profil = "200" Then debljina = 14.5
                If trenutni_profil = "250" Then debljina = 18.0
                If trenutni_profil = "315" Then debljina = 22.0
                If trenutni_profil = "400" Then debljina = 28.5
                If trenutni_profil = "500" Then debljina = 34.5
                If trenutni_profil = "630" Then debljina = 44.0
                If trenutni_profil = "800" Then debljina = 56.0
                If trenutni_profil = "1000" Then debljina = 74.5
                If trenutni_profil = "1200" Then debljina = 85.0
            End If
        End If

        'ID
        If dn_id = "ID" Then
            ' This list has the same six ID materials as odaberi_profil_prvi_put, in a different
            ' order.
            If materijal_cijevi = "PE KOR" Or materijal_cijevi = "PP KOR" Or materijal_cijevi = "PVC" Or materijal_cijevi = "BC" Or materijal_cijevi = "PE-HD KOR" Or materijal_cijevi = "GRP" Then

                ' GRP keys mirror the GRP ladder in odaberi_profil_prvi_put one for one. Some
                ' neighbouring sizes share a value: both 400 and 450 give 13, and both 600 and 650
                ' give 17.
                If materijal_cijevi = "GRP" Then

                    If trenutni_profil = "150" Then debljina = 6.0
                    If trenutni_profil = "200" Then debljina = 7.0
                    If trenutni_profil = "250" Then debljina = 9.0
                    If trenutni_profil = "300" Then debljina = 10.0

                    If trenutni_profil = "350" Then debljina = 12.0
                    If trenutni_profil = "400" Then debljina = 13.0
                    If trenutni_profil = "450" Then debljina = 13.0
                    If trenutni_profil = "500" Then debljina = 14.0
                    If trenutni_profil = "550" Then debljina = 15.0
                    If trenutni_profil = "600" Then debljina = 17.0

                    If trenutni_profil = "650" Then debljina = 17.0

                    If trenutni_profil = "700" Then debljina = 19.0
                    If trenutni_profil = "750" Then debljina = 20.0
                    If trenutni_profil = "800" Then debljina = 21.0
                    If trenutni_profil = "860" Then debljina = 22.0
                    If trenutni_profil = "900" Then debljina = 24.0
                    If trenutni_profil = "960" Then debljina = 25.0
                    If trenutni_profil = "1000" Then debljina = 26.0
                    If trenutni_profil = "1100" Then debljina = 28.0
                    If trenutni_profil = "1200" Then debljina = 31.0
                    If trenutni_profil = "1280" Then debljina = 33.0
                    If trenutni_profil = "1350" Then debljina = 34.0
                    If trenutni_profil = "1400" Then debljina = 36.0
                    If trenutni_profil = "1500" Then debljina = 38.0
                    If trenutni_profil = "1535" Then debljina = 39.0
                    If trenutni_profil = "1600" Then debljina = 41.0
                    If trenutni_profil = "1720" Then debljina = 44.0
                    If trenutni_profil = "1800" Then debljina = 46.0
                    If trenutni_profil = "1940" Then debljina = 49.0
                    If trenutni_profil = "2000" Then debljina = 51.0
                    If trenutni_profil = "2160" Then debljina = 54.0
                    If trenutni_profil = "2200" Then debljina = 56.0
                    If trenutni_profil = "2400" Then debljina = 60.0
                    If trenutni_profil = "2555" Then debljina = 64.0
                    If trenutni_profil = "3000" Then debljina = 74.0
                    If trenutni_profil = "3270" Then debljina = 85.0
                    If trenutni_profil = "3600" Then debljina = 89.0
                End If


                ' The three keys match the three-step PE-HD KOR ID ladder, so 300.0 gives 24.5.
                If materijal_cijevi = "PE-HD KOR" Then

                    If trenutni_profil = "250" Then debljina = 19.0
                    If trenutni_profil = "300" Then debljina = 24.5
                    If trenutni_profil = "400" Then debljina = 32.5
                End If

                ' Values here carry two decimals; for example, 500.0 yields 32.85.
                If materijal_cijevi = "PP KOR" Or materijal_cijevi = "PE KOR" Then
                    If trenutni_profil = "200" Then debljina = 12.85
                    If trenutni_profil = "250" Then debljina = 16.45
                    If trenutni_profil = "300" Then debljina = 19.7
                    If trenutni_profil = "400" Then debljina = 26.3
                    If trenutni_profil = "500" Then debljina = 32.85

                    If trenutni_profil = "600" Then debljina = 39.45
                    If trenutni_profil = "800" Then debljina = 53.15
                    If trenutni_profil = "1000" Then debljina = 67.15
                End If


                ' Keys run from 100 to 500, as in the PVC ladder, so 125.0 gives 3.7, and an
                ' unlisted size such as 350.0 leaves 0.
                If materijal_cijevi = "PVC" Then
                    If trenutni_profil = "100" Then debljina = 3.2
                    If trenutni_profil = "125" Then debljina = 3.7
                    If trenutni_profil = "150" Then debljina = 4.7
                    If trenutni_profil = "200" Then debljina = 5.9
                    If trenutni_profil = "250" Then debljina = 7.3
                    If trenutni_profil = "300" Then debljina = 9.2
                    If trenutni_profil = "400" Then debljina = 11.7
                    If trenutni_profil = "500" Then debljina = 12.3

                End If


                ' BC values grow in large steps, from 65 at 300 up to 220 at 1400.
                If materijal_cijevi = "BC" Then
                    If trenutni_profil = "300" Then debljina = 65.0
                    If trenutni_profil = "400" Then debljina = 75.0
                    If trenutni_profil = "500" Then debljina = 85.0
                    If trenutni_profil = "600" Then debljina = 100.0
                    If trenutni_profil = "800" Then debljina = 130.0
                    If trenutni_profil = "1000" Then debljina = 160.0
                    If trenutni_profil = "1200" Then debljina = 190.0
                    If trenutni_profil = "1400" Then debljina = 220.0
                End If
            Else
                ' This is the fallback for materials outside the ID list. It reuses the numbers of
                ' the OD PE-HD KOR table on the keys 200 to 1000, so 600.0 gives 44 while 160.0
                ' leaves 0.
                If trenutni_profil = "200" Then debljina = 14.5
                If trenutni_profil = "250" Then debljina = 18.0
                If trenutni_profil = "300" Then debljina = 22.0
                If trenutni_profil = "400" Then debljina = 28.5
                If trenutni_profil = "500" Then debljina = 34.5
                If trenutni_profil = "600" Then debljina = 44.0
                If trenutni_profil = "800" Then debljina = 56.0
                If trenutni_profil = "1000" Then debljina = 74.5
            End If
        End If

        ' ToString without a format provider uses the current culture, so a fractional value such
        ' as 12.85 can come out with a comma as the decimal separator on some systems. An
        ' unmatched lookup returns "0".
        Return debljina.ToString

    End Function
End Module
